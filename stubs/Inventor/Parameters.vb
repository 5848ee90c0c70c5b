' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): parameters.
' A parameter's Value is in database units (cm for lengths, radians for angles); its Expression is
' what the user typed, in its own units, and may name other parameters. Setting Value rewrites the
' expression; setting Expression re-evaluates it.
Imports System.Globalization
Imports Newtonsoft.Json.Linq

''' <summary>
''' Holds all of a document's parameters in one list, which UserParameters and ModelParameters
''' filter by IsUser. A parameter's value is computed again on each read by ExpressionReader, a
''' recursive parser over sums, products, unary minus, parentheses, numbers with units and parameter
''' names. JSON saves and restores the list.
''' </summary>
Public Class Parameters
    Inherits InvList(Of Parameter)

    Public ReadOnly Property UserParameters As UserParameters
    Public ReadOnly Property ModelParameters As ModelParameters

    Public Sub New()
        UserParameters = New UserParameters(Me)
        ModelParameters = New ModelParameters(Me)
    End Sub

    Friend Function Find(name As String) As Parameter
        Return List.Find(Function(p) p.Name = name)
    End Function

    Friend Function AddNew(name As String, expression As String, units As String, user As Boolean) As Parameter
        If Find(name) IsNot Nothing Then Throw New ArgumentException("A parameter named " & name & " exists already.")
        Dim p As New Parameter(Me) With {.Name = name, .Units = units, .IsUser = user}
        p.SetExpression(expression)
        List.Add(p)
        Return p
    End Function

    Friend Sub ReadJson(j As JArray)
        If j Is Nothing Then Return
        ' Every parameter exists before any expression is read, so an expression may name a later one.
        For Each o As JObject In j
            Dim p = AddNew(CStr(o("name")), "0", If(CStr(o("units")), "mm"), CBool(If(o("user"), False)))
            p.IsKey = CBool(If(o("key"), False))
            If o("list") IsNot Nothing Then
                For Each e In o("list") : p.ExpressionList.List.Add(CStr(e)) : Next
            End If
        Next
        For Each o As JObject In j
            Find(CStr(o("name"))).SetExpression(If(CStr(o("expression")), "0"))
        Next
    End Sub

    Friend Function WriteJson() As JArray
        Dim a As New JArray
        For Each p In List
            Dim o As New JObject From {{"name", p.Name}, {"expression", p.Expression}, {"units", p.Units}}
            If p.IsUser Then o("user") = True
            If p.IsKey Then o("key") = True
            If p.ExpressionList.Count > 0 Then o("list") = New JArray(p.ExpressionList.List)
            a.Add(o)
        Next
        Return a
    End Function

    ''' <summary>Evaluates an expression in the given units into database units.</summary>
    Friend Function Evaluate(expression As String, units As String) As Double
        Return New ExpressionReader(expression, Me, units).Read()
    End Function
End Class

Public Class UserParameters
    Inherits InvList(Of Parameter)
    Private ReadOnly all As Parameters

    Friend Sub New(all As Parameters)
        Me.all = all
    End Sub

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return all.List.FindAll(Function(p) p.IsUser).Count
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(index As Object) As Parameter
        Get
            Dim l As New InvList(Of Parameter)(all.List.FindAll(Function(p) p.IsUser))
            Return l(index)
        End Get
    End Property

    Public Overrides Function GetEnumerator() As Collections.IEnumerator
        Return all.List.FindAll(Function(p) p.IsUser).ToArray().GetEnumerator()
    End Function

    Public Function AddByExpression(Name As String, Expression As String, Units As Object) As Parameter
        Return all.AddNew(Name, Expression, UnitsName(Units), True)
    End Function

    Public Function AddByValue(Name As String, Value As Object, Units As Object) As Parameter
        Dim u = UnitsName(Units)
        Dim p = all.AddNew(Name, "0", u, True)
        p.Value = Value
        Return p
    End Function

    Private Shared Function UnitsName(units As Object) As String
        If TypeOf units Is UnitsTypeEnum Then
            Select Case CType(units, UnitsTypeEnum)
                Case UnitsTypeEnum.kMillimeterLengthUnits : Return "mm"
                Case UnitsTypeEnum.kCentimeterLengthUnits : Return "cm"
                Case UnitsTypeEnum.kTextUnits : Return "Text"
                Case UnitsTypeEnum.kBooleanUnits : Return "Boolean"
                Case UnitsTypeEnum.kUnitlessUnits : Return "ul"
                Case UnitsTypeEnum.kDegreeAngleUnits : Return "deg"
            End Select
        End If
        Return CStr(units)
    End Function
End Class

Public Class ModelParameters
    Inherits InvList(Of Parameter)
    Private ReadOnly all As Parameters

    Friend Sub New(all As Parameters)
        Me.all = all
    End Sub

    Default Public Overrides ReadOnly Property Item(index As Object) As Parameter
        Get
            Dim l As New InvList(Of Parameter)(all.List.FindAll(Function(p) Not p.IsUser))
            Return l(index)
        End Get
    End Property
End Class

Public Class ExpressionList
    Inherits InvList(Of String)

    Protected Overrides Function KeyOf(value As String) As String
        Return value
    End Function

    Public Function GetExpressionList() As String()
        Return List.ToArray()
    End Function

    Public Sub SetExpressionList(Expressions As Object, Optional Reserved As Object = Nothing, Optional Reserved2 As Object = Nothing)
        List.Clear()
        For Each e In Expressions : List.Add(CStr(e)) : Next
    End Sub
End Class

Public Class Parameter
    Private ReadOnly owner As Parameters
    Public Property Name As String
    Public Property Units As String
    Public Property IsKey As Boolean
    Public Property Comment As String = ""
    Public ReadOnly Property ExpressionList As New ExpressionList
    Friend IsUser As Boolean
    ''' <summary>Called after the value changes (a constraint's offset solves again).</summary>
    Friend Changed As Action
    Private _expression As String

    Friend Sub New(owner As Parameters)
        Me.owner = owner
    End Sub

    Public Property Expression As String
        Get
            Return _expression
        End Get
        Set(v As String)
            SetExpression(v)
        End Set
    End Property

    Friend Sub SetExpression(v As String)
        If Units <> "Text" AndAlso Units <> "Boolean" Then owner.Evaluate(v, Units)
        _expression = v
        If Changed IsNot Nothing Then Changed()
    End Sub

    ''' <summary>The value in database units; text for Text, a Boolean for Boolean parameters.</summary>
    Public Property Value As Object
        Get
            Select Case Units
                Case "Text" : Return _expression.Trim(""""c)
                Case "Boolean" : Return String.Equals(_expression, "True", StringComparison.OrdinalIgnoreCase)
            End Select
            Return owner.Evaluate(_expression, Units)
        End Get
        Set(v As Object)
            Select Case Units
                Case "Text" : _expression = """" & CStr(v) & """"
                Case "Boolean" : _expression = If(CBool(v), "True", "False")
                Case Else
                    _expression = (CDbl(v) / ExpressionReader.UnitFactor(Units)).ToString("0.######", CultureInfo.InvariantCulture) & " " & Units
            End Select
            If Changed IsNot Nothing Then Changed()
        End Set
    End Property

    Public ReadOnly Property ModelValue As Object
        Get
            Return Value
        End Get
    End Property

    Public ReadOnly Property ParameterType As ParameterTypeEnum
        Get
            Return If(IsUser, ParameterTypeEnum.kUserParameter, ParameterTypeEnum.kModelParameter)
        End Get
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Return Name
        End Get
    End Property

    Public Sub Delete()
        ' This removes the parameter even when another parameter's expression names it, with no
        ' check. Inventor refuses to delete a parameter that other parameters use.
        owner.List.Remove(Me)
    End Sub
End Class

''' <summary>Reads an arithmetic expression with units and parameter names into database units.</summary>
Friend Class ExpressionReader
    Private ReadOnly text As String
    Private ReadOnly params As Parameters
    Private ReadOnly units As String
    Private pos As Integer

    Friend Sub New(text As String, params As Parameters, units As String)
        Me.text = If(text, "")
        Me.params = params
        Me.units = units
    End Sub

    ''' <summary>Database units per unit: cm for lengths, radians for angles.</summary>
    Friend Shared Function UnitFactor(u As String) As Double
        ' Only these unit names are known, and any other, such as ft, throws here. Inventor's
        ' expressions accept many more length and angle units.
        Select Case u
            Case "mm" : Return 0.1
            Case "cm" : Return 1
            Case "m" : Return 100
            Case "in" : Return 2.54
            Case "deg", "°" : Return Math.PI / 180
            Case "rad", "ul", "" : Return 1
        End Select
        Throw New ArgumentException("Unknown unit " & u)
    End Function

    Friend Function Read() As Double
        Dim v = Sum()
        Skip()
        If pos < text.Length Then Throw New ArgumentException("Bad expression: " & text)
        Return v
    End Function

    Private Sub Skip()
        While pos < text.Length AndAlso Char.IsWhiteSpace(text(pos)) : pos += 1 : End While
    End Sub

    Private Function Sum() As Double
        Dim v = Product()
        Do
            Skip()
            If pos >= text.Length Then Return v
            Dim c = text(pos)
            If c = "+"c Then
                pos += 1 : v += Product()
            ElseIf c = "-"c Then
                pos += 1 : v -= Product()
            Else
                Return v
            End If
        Loop
    End Function

    Private Function Product() As Double
        Dim v = Unary()
        Do
            Skip()
            If pos >= text.Length Then Return v
            Dim c = text(pos)
            If c = "*"c Then
                pos += 1 : v *= Unary() / Factor()
            ElseIf c = "/"c Then
                pos += 1 : v /= Unary() / Factor()
            Else
                Return v
            End If
        Loop
    End Function

    ''' <summary>A multiplied or divided operand is a plain number, so its unit scaling is undone.</summary>
    Private Function Factor() As Double
        Return lastWasPlain
    End Function
    Private lastWasPlain As Double = 1

    Private Function Unary() As Double
        Skip()
        If pos < text.Length AndAlso text(pos) = "-"c Then
            pos += 1
            Return -Unary()
        End If
        If pos < text.Length AndAlso text(pos) = "("c Then
            pos += 1
            Dim v = Sum()
            Skip()
            pos += 1
            lastWasPlain = 1
            Return v
        End If
        Dim start = pos
        If pos < text.Length AndAlso (Char.IsDigit(text(pos)) OrElse text(pos) = "."c) Then
            While pos < text.Length AndAlso (Char.IsDigit(text(pos)) OrElse text(pos) = "."c) : pos += 1 : End While
            Dim num = Double.Parse(text.Substring(start, pos - start), CultureInfo.InvariantCulture)
            Skip()
            Dim u = Word()
            If u = "" Then
                ' A bare number is in the parameter's own units; as a factor it stays plain.
                lastWasPlain = UnitFactor(units)
                Return num * UnitFactor(units)
            End If
            lastWasPlain = 1
            Return num * UnitFactor(u)
        End If
        ' A name is looked up only as a parameter, so a function call such as sin(x) fails here as
        ' an unknown parameter, and a ^ operator stops Read with a bad expression. Inventor
        ' accepts both functions and powers in expressions.
        Dim name = Word()
        If name = "" Then Throw New ArgumentException("Bad expression: " & text)
        Dim p = params.Find(name)
        If p Is Nothing Then Throw New ArgumentException("Unknown parameter " & name & " in " & text)
        lastWasPlain = 1
        Return CDbl(p.Value)
    End Function

    Private Function Word() As String
        Dim start = pos
        While pos < text.Length AndAlso (Char.IsLetterOrDigit(text(pos)) OrElse text(pos) = "_"c OrElse text(pos) = "°"c OrElse text(pos) = ":"c)
            pos += 1
        End While
        Return text.Substring(start, pos - start)
    End Function
End Class
