''' <summary>
''' Util.GetThen on the company database's stand-in (stubs/erp): the 搭接孔 row of a width, "" for a
''' width with no row, a text beginning with 无法 when the database cannot be reached (SplitBars
''' tells these three apart).
''' </summary>
Public Class GetThenTests

    Private Shared Function GetThen(table As String, json As String) As String
        Return GetType(DALVEVIO.RenameTpFile).Assembly.GetType("DALVEVIO.Util").GetMethod("GetThen").Invoke(Nothing, {table, json})
    End Function

    <Fact>
    Public Sub GetThen_gives_the_row_of_a_width_nothing_for_an_unknown_width_and_a_failure_when_down()
        Assert.Equal("{""Width"":""80"",""孔径"":""13"",""孔长"":""20"",""初始孔长度方向位置"":""20"",""初始孔宽度方向位置"":""20"",""孔数"":""4"",""孔距"":""40""}",
                     GetThen("搭接孔", "{""Width"":""80""}"))
        Assert.Equal("", GetThen("搭接孔", "{""Width"":""70""}"))

        ' A loopback port where no server listens.
        Environment.SetEnvironmentVariable("DALVEVIO_ERP", "Server=127.0.0.1;Port=1;Database=erp;User ID=dalvevio;Password=dalvevio")
        Try
            Assert.StartsWith("无法", GetThen("搭接孔", "{""Width"":""80""}"))
        Finally
            Environment.SetEnvironmentVariable("DALVEVIO_ERP", Nothing)
        End Try
    End Sub

End Class
