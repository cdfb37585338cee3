' Stand-in for the Pinger web service: the operations that the library's proxy calls, each under
' the action http://tempuri.org/<operation>, doing their work on a plain patch list and in memory.
<ServiceContract(Namespace:="http://tempuri.org/")>
Public Class Service

    Private ReadOnly patchFile As String
    Private ReadOnly records As New List(Of String())

    ''' <summary>
    ''' The patch list holds one patch a line, the product, a tab and the patch's name, oldest first.
    ''' </summary>
    Public Sub New(ByVal patchFile As String)
        Me.patchFile = patchFile
    End Sub

    ''' <summary>
    ''' Keeps the record of a product being opened and returns its number, 1 for the first.
    ''' </summary>
    <OperationContract(Action:="http://tempuri.org/insertRecord")>
    Public Function insertRecord(ByVal strAlvavioSno As String, ByVal strGoldMineUsername As String, ByVal strFullname As String, ByVal strGoldMineSno As String, ByVal strOpenMode As String, ByVal strProduct As String) As Integer
        SyncLock records
            records.Add({strAlvavioSno, strGoldMineUsername, strFullname, strGoldMineSno, strOpenMode, strProduct})
            Console.WriteLine("record {0}: {1}", records.Count, String.Join(" | ", records(records.Count - 1)))
            Return records.Count
        End SyncLock
    End Function

    ''' <summary>
    ''' The last patch that the list holds for the product, or an empty string when it has none.
    ''' </summary>
    <OperationContract(Action:="http://tempuri.org/GetLatestPatch")>
    Public Function GetLatestPatch(ByVal strProduct As String) As String
        Dim latest As String = ""
        For Each line As String In File.ReadLines(patchFile)
            Dim fields() As String = line.Split(ControlChars.Tab)
            If fields.Length = 2 AndAlso fields(0) = strProduct Then latest = fields(1)
        Next
        Return latest
    End Function

    <OperationContract(Action:="http://tempuri.org/GetLatestPatchGoldMine")>
    Public Function GetLatestPatchGoldMine() As String
        Return GetLatestPatch("GoldMine")
    End Function

    <OperationContract(Action:="http://tempuri.org/GetLatestPatchQuoteWorks")>
    Public Function GetLatestPatchQuoteWorks() As String
        Return GetLatestPatch("QuoteWorks")
    End Function

    <OperationContract(Action:="http://tempuri.org/GetLatestPatchSugarPOP")>
    Public Function GetLatestPatchSugarPOP() As String
        Return GetLatestPatch("SugarPOP")
    End Function

End Class
