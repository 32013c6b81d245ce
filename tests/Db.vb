''' <summary>Direct SQL for rows that no controller writes (reference data, the CMS's own tables).</summary>
Public Module Db
    Public Sub Execute(sql As String, ParamArray args() As Object)
        Using cn As New MySqlConnection(ConfigurationManager.ConnectionStrings("SiteSqlServer").ConnectionString)
            cn.Open()
            Using cmd As New MySqlCommand(sql, cn)
                For i = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@" & i, args(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub AddZip(zip As String, city As String, county As String, state As String, country As String, latitude As Double, longitude As Double)
        ' The seven values fill @0 to @6 in order, so latitude binds to @5 and longitude to @6.
        Execute("INSERT INTO CYTEREL_ZipCodes (Zip, City, County, State, Country, Latitude, Longitude) VALUES (@0, @1, @2, @3, @4, @5, @6)",
                zip, city, county, state, country, latitude, longitude)
    End Sub
End Module
