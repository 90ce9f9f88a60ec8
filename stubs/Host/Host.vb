' Stand-in for Excel's start: it makes the Excel stand-in's Application with one workbook and its
' window, creates the add-in by its ProgId and connects it, runs the window and disconnects the
' add-in when the window closes.
Imports Extensibility
Imports Microsoft.Office.Interop

Public Module Host
    ''' <summary>Excel's part up to running the window; the tests load the add-in through it.</summary>
    Public Function Start(ByVal app As Excel.Application) As IDTExtensibility2
        app.AddWorkbook()
        Dim addIn As IDTExtensibility2 = CreateObject("ZALRAFEN.Connect")
        addIn.OnConnection(app, ext_ConnectMode.ext_cm_Startup, addIn, Nothing)
        addIn.OnStartupComplete(Nothing)
        Return addIn
    End Function

    Sub Main()
        Dim app As New Excel.Application
        Dim addIn = Start(app)
        Windows.Forms.Application.Run(app.ActiveWorkbook.Window)
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
    End Sub
End Module
