' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): collection types.
' Collections are 1-based, take a number or a name as their Item, and enumerate over a snapshot so
' that deleting inside a For Each loop works, as Inventor's do.
Imports System.Collections

''' <summary>Base of the stand-in's collections: a list addressed by 1-based index or by name.</summary>
Public Class InvList(Of T)
    Implements IEnumerable

    Protected Friend ReadOnly List As New List(Of T)

    Public Sub New()
    End Sub

    Public Sub New(items As IEnumerable(Of T))
        List.AddRange(items)
    End Sub

    Public Overridable ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>The name an item answers to in Item(name); its Name property by default.</summary>
    Protected Overridable Function KeyOf(value As T) As String
        Return CStr(CallByName(value, "Name", CallType.Get))
    End Function

    Default Public Overridable ReadOnly Property Item(index As Object) As T
        Get
            If TypeOf index Is String Then
                For Each v In List
                    If KeyOf(v) = CStr(index) Then Return v
                Next
                Throw New ArgumentException("The parameter is incorrect: no item named " & CStr(index))
            End If
            Dim i As Integer = CInt(index)
            If i < 1 OrElse i > List.Count Then Throw New ArgumentException("The parameter is incorrect: index " & i)
            Return List(i - 1)
        End Get
    End Property

    Public Overridable Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List.ToArray().GetEnumerator()
    End Function
End Class

''' <summary>A read-only list of any objects (selections, menus' entities).</summary>
Public Class ObjectsEnumerator
    Inherits InvList(Of Object)
    Public Sub New()
    End Sub
    Public Sub New(items As IEnumerable(Of Object))
        MyBase.New(items)
    End Sub
End Class

''' <summary>A list of any objects that the add-in fills.</summary>
Public Class ObjectCollection
    Inherits InvList(Of Object)
    Public Sub Add(value As Object)
        List.Add(value)
    End Sub
    Public Sub Clear()
        List.Clear()
    End Sub
    Public Sub Remove(index As Integer)
        List.RemoveAt(index - 1)
    End Sub
End Class

Public Class FaceCollection
    Inherits ObjectCollection
End Class

Public Class EdgeCollection
    Inherits ObjectCollection
End Class

''' <summary>Named values passed with commands and options.</summary>
Public Class NameValueMap
    Inherits InvList(Of Object)
    Private ReadOnly names As New List(Of String)

    Public Sub Add(name As String, value As Object)
        names.Add(name)
        List.Add(value)
    End Sub

    Public Property Value(name As String) As Object
        Get
            Dim i = names.IndexOf(name)
            If i < 0 Then Throw New ArgumentException("The parameter is incorrect: " & name)
            Return List(i)
        End Get
        Set(v As Object)
            Dim i = names.IndexOf(name)
            If i < 0 Then
                Add(name, v)
            Else
                List(i) = v
            End If
        End Set
    End Property

    Public ReadOnly Property Name(index As Integer) As String
        Get
            Return names(index - 1)
        End Get
    End Property
End Class
