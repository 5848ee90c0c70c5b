Imports System.IO

''' <summary>
''' Starts the host for a test as example/Program.vb does, in a fresh working folder laid out as
''' start.sh lays it out: every file of the repository's files/ under the literal Windows names the
''' add-in uses (both spellings files and Files), and the document's folder from tests/models/
''' under D:\Work\. The folder becomes the current directory. Dialogs answers message boxes while
''' the host is up; Dispose closes every form and unloads the add-in.
''' </summary>
Public Class TestHost
    Implements IDisposable

    Public ReadOnly App As Inventor.Application
    Public ReadOnly AddIn As DALVEVIO.GarririxSM.StandardAddInServer
    Public ReadOnly Dialogs As New Dialogs()

    ''' <summary>document: a path under tests/models/, e.g. "cabinet/Cabinet.iam".</summary>
    Public Sub New(document As String)
        Dim bin As String = Path.GetDirectoryName(GetType(TestHost).Assembly.Location)
        Dim root As String = bin
        Do Until File.Exists(Path.Combine(root, "tests", "DALVEVIO.Tests.vbproj"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        ' The documents sit in work/run: a folder the code takes from DirectoryInfo(...).Parent is
        ' the full path of work/run, so the files it writes there land in work/, removed here too.
        Dim top As String = Path.Combine(bin, "work")
        If Directory.Exists(top) Then Directory.Delete(top, True)
        Dim work As String = Path.Combine(top, "run")
        Directory.CreateDirectory(work)
        Lay(Path.Combine(root, "files"), "D:\BELRIZO-File\Inventor\files\", work)
        Lay(Path.Combine(root, "files"), "D:\BELRIZO-File\Inventor\Files\", work)
        Dim model As String = Path.Combine(root, "tests", "models", document)
        Lay(Path.GetDirectoryName(model), "D:\Work\", work)
        Environment.CurrentDirectory = work

        App = New Inventor.Application()
        App.Documents.Open("D:\Work\" & Path.GetFileName(model))
        AddIn = New DALVEVIO.GarririxSM.StandardAddInServer()
        AddIn.Activate(New Inventor.ApplicationAddInSite(App), True)
    End Sub

    ''' <summary>A click on the add-in's button of that internal name.</summary>
    Public Sub Click(internalName As String)
        DirectCast(App.CommandManager.ControlDefinitions.Item(internalName), Inventor.ButtonDefinition).Execute()
    End Sub

    ''' <summary>The open forms of type T.</summary>
    Public Shared Function Forms(Of T As Form)() As T()
        Return Application.OpenForms.OfType(Of T)().ToArray()
    End Function

    ''' <summary>Each file folder/a/b becomes the one file work/prefix + "a\b".</summary>
    Private Shared Sub Lay(folder As String, prefix As String, work As String)
        If Not Directory.Exists(folder) Then Return
        For Each f As String In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
            Dim name As String = f.Substring(folder.Length + 1).Replace(Path.DirectorySeparatorChar, "\"c)
            File.Copy(f, Path.Combine(work, prefix & name))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        Dialogs.Dispose()
        AddIn.Deactivate()
    End Sub

End Class
