Imports System.Web.Services.WebService

' A basic class with a method that is exposed as COM Automation

<ComClass(BririTra.ClassId, BririTra.InterfaceId, BririTra.EventsId)>
Public Class BririTra

    ''' <summary>
    ''' The ComClass attribute takes its GUIDs from these. Changing one alters the COM identity that
    ''' registered clients use.
    ''' </summary>
    Public Const ClassId As String = "f5dcfb08-7a83-4501-bd89-03e38cad819c"
    Public Const InterfaceId As String = "8a313e0b-60e5-4ff4-8a7d-e7b1582eec71"
    Public Const EventsId As String = "fe55f7d8-691f-4c76-968a-37019fa9bb53"

    Public Sub DisplayMessage()
        MsgBox("Hello from MyComClass!")
    End Sub

    ''' <summary>
    ''' Builds a new proxy on each call and blocks until the service answers. Network errors and
    ''' SOAP faults reach the COM caller as exceptions.
    ''' </summary>
    Public Function GetLatestPatch(ByVal strProduct As String) As String
        Dim proxy As New localhost.Service
        Return proxy.GetLatestPatch(strProduct)
    End Function

    Public Function insertRecord(ByVal strAlvavioSno As String, ByVal strGoldMineUsername As String, ByVal strFullname As String, ByVal strGoldMineSno As String, ByVal strOpenMode As String, ByVal strProduct As String) As Integer
        Dim proxy As New localhost.Service
        Return proxy.insertRecord(strAlvavioSno, strGoldMineUsername, strFullname, strGoldMineSno, strOpenMode, strProduct)
    End Function

End Class
