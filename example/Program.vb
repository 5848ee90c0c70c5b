' The host program: it plays Inventor's part and no more. It creates the Inventor stand-in, opens the
' document named on the command line, loads the add-in as Inventor does at start-up and runs the
' main window; when the window closes it unloads the add-in. As Inventor does, it reports an
' exception from the add-in's commands and forms in a message box and carries on.
Imports System.Windows.Forms

Module Program

    <System.STAThread>
    Sub Main(args As String())
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, Sub(sender, e) MessageBox.Show(e.Exception.Message, "Inventor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Dim app As New Inventor.Application()
        If args.Length > 0 Then
            app.Documents.Open(args(0))
        End If

        Dim addIn As New DALVEVIO.GarririxSM.StandardAddInServer()
        addIn.Activate(New Inventor.ApplicationAddInSite(app), True)

        Application.Run(app.MainWindow)

        addIn.Deactivate()
    End Sub

End Module
