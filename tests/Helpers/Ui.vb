Imports System.Runtime.ExceptionServices
Imports System.Threading

' Tests that touch Windows Forms run one at a time, on the one UI thread below.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One STA thread that pumps Windows Forms messages for the whole test run, as the host's main
''' thread does; Run executes a test's body on it, so forms, timers and modal dialogs behave as in
''' the host.
''' </summary>
Public Module Ui

    Private pump As Control

    Public Sub Run(body As Action)
        If pump Is Nothing Then Start()
        Dim failure As ExceptionDispatchInfo = Nothing
        pump.Invoke(Sub()
                        Try
                            body()
                        Catch ex As Exception
                            failure = ExceptionDispatchInfo.Capture(ex)
                        End Try
                    End Sub)
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Private Sub Start()
        Dim ready As New ManualResetEvent(False)
        Dim thread As New Thread(Sub()
                                     pump = New Control()
                                     pump.CreateControl()
                                     ready.Set()
                                     Application.Run()
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
        ready.WaitOne()
    End Sub

End Module
