Imports Inventor
Imports MySqlConnector
Imports Newtonsoft.Json

Partial Module Util

    ''' <summary>
    ''' Connection string of the company database (ERP). The environment variable DALVEVIO_ERP
    ''' replaces the default, which is the server on this machine's loopback (stubs/erp/start).
    ''' </summary>
    Public ReadOnly Property ErpConnectionString As String
        Get
            Dim s As String = Environment.GetEnvironmentVariable("DALVEVIO_ERP")
            If String.IsNullOrEmpty(s) Then
                s = "Server=127.0.0.1;Port=3306;Database=erp;User ID=dalvevio;Password=dalvevio"
            End If
            Return s
        End Get
    End Property

    ''' <summary>
    ''' 查询规则表: sJson gives column names and values, e.g. {"Width":"80"}. Returns the first
    ''' matching row as a JSON object of strings, "" when no row matches, and a text starting with
    ''' 无法 when the query fails.
    ''' </summary>
    Public Function GetThen(ByVal sTable As String, ByVal sJson As String) As String
        Try
            Dim oWhere As Dictionary(Of String, String) = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(sJson)
            Using conn As New MySqlConnection(ErpConnectionString)
                conn.Open()
                Dim cmd As MySqlCommand = conn.CreateCommand()
                Dim sSql As String = "SELECT * FROM `" & sTable & "`"
                Dim i As Integer = 0
                For Each kv As KeyValuePair(Of String, String) In oWhere
                    sSql &= If(i = 0, " WHERE `", " AND `") & kv.Key & "` = @p" & i
                    cmd.Parameters.AddWithValue("@p" & i, kv.Value)
                    i += 1
                Next
                cmd.CommandText = sSql & " LIMIT 1"
                Using rd As MySqlDataReader = cmd.ExecuteReader()
                    If Not rd.Read() Then
                        Return ""
                    End If
                    Dim oRow As New Dictionary(Of String, String)
                    For j As Integer = 0 To rd.FieldCount - 1
                        oRow.Add(rd.GetName(j), Convert.ToString(rd.GetValue(j)))
                    Next
                    Return JsonConvert.SerializeObject(oRow)
                End Using
            End Using
        Catch ex As Exception
            Return "无法查询" & sTable & ": " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' 流水号 such as X5: the number of digits after its leading letter.
    ''' </summary>
    Public Function HandleNum(ByVal sNum As String) As Integer
        Return Len(sNum) - 1
    End Function

    ''' <summary>
    ''' Whether the number is already taken by a material in the ERP. False when the database
    ''' cannot be read (HasErpNum reports that).
    ''' </summary>
    Public Function HasSN(ByVal sName As String) As Boolean
        Try
            Using conn As New MySqlConnection(ErpConnectionString)
                conn.Open()
                Dim cmd As New MySqlCommand("SELECT COUNT(*) FROM 物料 WHERE 物料号 = @num", conn)
                cmd.Parameters.AddWithValue("@num", sName)
                Return CLng(cmd.ExecuteScalar()) > 0
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The material number to use for the part: the ERP's number for a material with the part's
    ''' Description, else sName. "" when the query fails, "无法连接到数据库获取信息" when the database
    ''' cannot be reached.
    ''' </summary>
    Public Function HasErpNum(ByVal oPartDoc As PartDocument, ByVal sName As String) As String
        Using conn As New MySqlConnection(ErpConnectionString)
            Try
                conn.Open()
            Catch ex As Exception
                Return "无法连接到数据库获取信息"
            End Try
            Try
                Dim cmd As New MySqlCommand("SELECT 物料号 FROM 物料 WHERE 描述 = @desc LIMIT 1", conn)
                cmd.Parameters.AddWithValue("@desc", oPartDoc.PropertySets.Item("Design Tracking Properties").Item("Description").Value)
                Dim o As Object = cmd.ExecuteScalar()
                If o Is Nothing Then
                    Return sName
                End If
                Return CStr(o)
            Catch ex As Exception
                Return ""
            End Try
        End Using
    End Function

    ''' <summary>
    ''' sName back when the part may take that number: no ERP material has it, or the material
    ''' that has it is the part's own (same Description). Else, or when the query fails, "".
    ''' </summary>
    Public Function HasExistingFileNum(ByVal oPartDoc As PartDocument, ByVal sName As String) As String
        Try
            Using conn As New MySqlConnection(ErpConnectionString)
                conn.Open()
                Dim cmd As New MySqlCommand("SELECT 描述 FROM 物料 WHERE 物料号 = @num", conn)
                cmd.Parameters.AddWithValue("@num", sName)
                Dim o As Object = cmd.ExecuteScalar()
                If o Is Nothing OrElse CStr(o) = oPartDoc.PropertySets.Item("Design Tracking Properties").Item("Description").Value Then
                    Return sName
                End If
                Return ""
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
