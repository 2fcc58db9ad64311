' Stand-in for the RenleTro shared library's utility classes (the maker's library cannot be had):
' only the members the project calls, written from its callers.
Imports System.Security.Cryptography
Imports System.Text

Namespace RenleTro.Utility

    Public NotInheritable Class ArrayEx
        Public Shared Function GetSubset(Of T)(Data() As T, Start As Integer, Count As Integer) As T()
            Dim _Subset(Count - 1) As T
            Array.Copy(Data, Start, _Subset, 0, Count)
            Return _Subset
        End Function

        ''' <summary>
        ''' Each element in the given format, joined by the separator.
        ''' </summary>
        Public Shared Function AsString(Of T As IFormattable)(Data() As T, Format As String, Separator As String) As String
            Return String.Join(Separator, Data.Select(Function(Item) Item.ToString(Format, Nothing)))
        End Function
    End Class

End Namespace
