' Message type carrying only the base error code and text; its ToString renders them as "Error
' Code {code}, Message {text}", which the debugger display also shows.
Imports System.Runtime.Serialization
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenroVo.Alderex.TagStructure
Imports System.ServiceModel

<Serializable()>
<DataContract()>
<DebuggerDisplay("{ToString(),nq}")>
<CLSCompliant(False)>
Public Class CoreResponse
  Inherits CoreMessage

  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    MyBase.New(ErrCode, ErrMsg)

  End Sub

  Public Overrides Function toString() As String
    Return String.Format("Error Code {0}, Message {1}", ErrCode.ToString(), ErrMsg)

  End Function


  End Class
