Imports System.Runtime.Serialization
''' <summary>
''' This object is used to represent the information that CoreServiceManager has for individual Station Antennas. 
''' This is serialized into the database for use by the Alderex.Core library.
''' </summary>
<DataContract()>
<Diagnostics.DebuggerDisplay("{ToString(),nq}")>
<CLSCompliant(False)>
<Serializable()>
Public Class AntennaMaster
    Inherits CoreMessage


    ''' <summary>
    ''' The Order values fix the serialized member order, so keep them unchanged when adding fields.
    ''' </summary>
    <DataMember(Order:=0)>
    Public RecId As Integer = Nothing                 'A unique identifier
    <DataMember(Order:=1)>
    Public StationName As String = Nothing            'Station name (arbitrary) that is to be included on observations, Station status, errors, etc
    <DataMember(Order:=2)>
    Public PortalName As String = Nothing             'Name of portal (Ingress, Egress)
    <DataMember(Order:=3)>
    Public AntennaID As Integer = Nothing             'Antennas are numbered ina sequence: 1..N for as many antennas as there are for the process.
    <DataMember(Order:=4)>
    Public RFIDAntenna As Integer = Nothing           'Antenna Id located at the RFID Reader
    <DataMember(Order:=5)>
    Public TxPower As Double = Nothing                'Transmit power (dBm) for this antenna. (Reader Parameter: TxLeveldBm)
    <DataMember(Order:=6)>
    Public RxSensitivity As Integer = Nothing         '(Reader Parameter: RxSensitivityDBm)
    <DataMember(Order:=7)>
    Public Enabled As Boolean = Nothing               'Whether or not Core uses this Antenna to determine Load Status
    <DataMember(Order:=8)>
    Public TagMgrTimeOut As Integer = Nothing         'Time in milliseconds until a non-static tag is considered "gone" by the TagManager (Reader Parameter: lp_ConsiderTagGoneTimeout)
    <DataMember(Order:=9)>
    Public TagMgrDupTime As Integer = Nothing         'Time in milliseconds that dups are removed by the Tag Manager
    <DataMember(Order:=10)>
    Public TimeStamp As Date = Nothing               'Datestamp is added implicitly by middleware when inserting or updating. 

    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.ErrCode = ErrCode
        MyBase.ErrMsg = ErrMsg
    End Sub

    ''' <summary>
    ''' RecId and TimeStamp are left out, giving for example
    ''' "Dock4,Ingress,2,1,30,-70,True,500,200". A comma inside StationName or PortalName makes the
    ''' fields ambiguous to split.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Join(",", StationName, PortalName, AntennaID.ToString, RFIDAntenna.ToString, TxPower.ToString, RxSensitivity.ToString, Enabled.ToString, TagMgrTimeOut.ToString, TagMgrDupTime.ToString)
    End Function

    Public Function CompareTo(AntMaster As AntennaMaster) As Boolean
        Return Compare(Me, AntMaster)
    End Function

    ''' <summary>
    ''' RecId is not compared, so records that differ only in RecId are equal. TimeStamp is
    ''' compared, so the same settings saved at different times are not equal. Every field is
    ''' evaluated, and a Nothing argument on either side throws.
    ''' </summary>
    Public Shared Function Compare(am1 As AntennaMaster, am2 As AntennaMaster) As Boolean
        Return am1.StationName = am2.StationName And
               am1.PortalName = am2.PortalName And
               am1.AntennaID = am2.AntennaID And
               am1.RFIDAntenna = am2.RFIDAntenna And
               am1.TxPower = am2.TxPower And
               am1.RxSensitivity = am2.RxSensitivity And
               am1.Enabled = am2.Enabled And
               am1.TagMgrTimeOut = am2.TagMgrTimeOut And
               am1.TagMgrDupTime = am2.TagMgrDupTime And
               am1.TimeStamp = am2.TimeStamp
    End Function

    ''' <summary>
    ''' Either operand being Nothing throws, since both are dereferenced; use Is Nothing to test for
    ''' a missing record.
    ''' </summary>
    Public Shared Operator =(am1 As AntennaMaster, am2 As AntennaMaster) As Boolean
        Return am1.CompareTo(am2)
    End Operator

    Public Shared Operator <>(am1 As AntennaMaster, am2 As AntennaMaster) As Boolean
        Return Not am1.CompareTo(am2)
    End Operator


End Class
