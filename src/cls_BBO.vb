Imports MySqlConnector

' Torneos y puntos de los jugadores en MariaDB, con la cadena de conexión "BBO" de web.config.
Public Class cls_BBO

    Private Function Ejecutar(ByVal sql As String, ByVal ParamArray Valores() As Object) As Data.DataSet
        Dim ds As New Data.DataSet
        Using cn As New MySqlConnection(Configuration.ConfigurationManager.ConnectionStrings("BBO").ConnectionString)
            Dim cmd As New MySqlCommand(sql, cn)
            For i As Integer = 0 To Valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, Valores(i))
            Next
            Dim da As New MySqlDataAdapter(cmd)
            da.Fill(ds)
        End Using
        Return ds
    End Function

    ' "OK", o el mensaje de la base (el mismo Pool y Periodo dos veces rompe la clave única).
    Public Function Torneo_Ins(ByVal Pool As String, ByVal Periodo As String) As String
        Try
            Ejecutar("INSERT INTO Torneo (Pool, Periodo) VALUES (@p0, @p1)", Pool, Periodo)
            Return "OK"
        Catch ex As MySqlException
            Return ex.Message
        End Try
    End Function

    ' La columna de esta carga: el Periodo del último torneo registrado.
    Public Function Puntos_Columna() As Data.DataSet
        Return Ejecutar("SELECT Periodo FROM Torneo ORDER BY Id DESC LIMIT 1")
    End Function

    Public Function Puntos_Pk(ByVal Usuario As String) As Data.DataSet
        Return Ejecutar("SELECT * FROM Puntos WHERE Usuario = @p0 AND Periodo = @p1", Usuario, Puntos_Columna.Tables(0).Rows(0).Item(0))
    End Function

    Public Sub Puntos_Ins(ByVal Usuario As String, ByVal Columna As String, ByVal Puntos As Long)
        Ejecutar("INSERT INTO Puntos (Usuario, Periodo, Puntos) VALUES (@p0, @p1, @p2)", Usuario, Columna, Puntos)
    End Sub

    Public Sub Puntos_Upd(ByVal Usuario As String, ByVal Columna As String, ByVal Puntos As Long)
        Ejecutar("UPDATE Puntos SET Puntos = Puntos + @p2 WHERE Usuario = @p0 AND Periodo = @p1", Usuario, Columna, Puntos)
    End Sub

    Public Sub Totalizar()
        Ejecutar("DELETE FROM Total; INSERT INTO Total SELECT Usuario, SUM(Puntos) FROM Puntos GROUP BY Usuario")
    End Sub
End Class
