' Checks for a logged-in session, then on submit registers txt_Pool and txt_Periodo through
' cls_BBO.Torneo_Ins and shows any reply other than "OK" in lbl_mensaje. On "OK" it reads
' Archivo.lin from a BBO folder beside the assembly's directory. It passes selected caret lines to
' Dato, which parses a number and two names and records points for both under the column from
' Puntos_Columna. Totalizar runs after the whole file is read.
Imports System.Reflection.Assembly 'ensamblaje
Imports System.Web.UI.WebControls

Partial Public Class BBO_Pool
    Inherits System.Web.UI.Page

    Dim obj_BBO As New cls_BBO

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Usuario") = "" Then
            ' Right drops the two leading characters of the app-relative path, so "~/pool.aspx" is
            ' passed as "pool.aspx".
            Response.Redirect("http://www.torneos.example/login.aspx?Pagina=" & Right(AppRelativeVirtualPath, Len(AppRelativeVirtualPath) - 2))
        End If
    End Sub

    Protected Sub btn_Aceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Aceptar.Click
        Dim mensaje As String

        mensaje = obj_BBO.Torneo_Ins(txt_Pool.Text, txt_Periodo.Text)

        If mensaje = "OK" Then
            CargarArchivo()
        Else
            lbl_mensaje.Text = mensaje
            lbl_mensaje.Visible = True
        End If
    End Sub

    Private Sub CargarArchivo()
        Dim Linea As Long
        Dim Mano As Long
        Dim LineaNum As Long = 1

        Dim strDato As String

        Dim path As String = GetExecutingAssembly.CodeBase
        path = Right(path, Len(path) - 7)
        While Not Right(path, 1) = "/"
            path = Left(path, Len(path) - 1)
        End While
        path = Left(path, Len(path) - 4) & "BBO"

        Using sr As New System.IO.StreamReader(path & "/Archivo.lin")
            ' The test comes after the body, so the final Nothing read also passes through it; it
            ' fails the caret test and is ignored.
            Do
                Linea = Linea + 1

                strDato = sr.ReadLine

                If Linea > 1 Then 'El primero se elimina

                    ' Only lines between the first and second "nt|" count, because Mano is 0
                    ' before the first marker and 2 or more after the second. Within that block,
                    ' the first two caret lines are skipped.
                    If strDato = "nt|" Then
                        Mano = Mano + 1
                        LineaNum = 1
                    Else
                        If Mano = 1 Then
                            If Trim(strDato) <> "" And Mid(Trim(strDato), 1, 1) = "^" Then
                                If LineaNum > 2 Then ' Los primeros son la mano
                                    Dato(strDato)
                                End If
                                LineaNum = LineaNum + 1
                            End If
                        End If
                    End If
                End If
            Loop Until strDato Is Nothing
            sr.Close()
        End Using

        obj_BBO.Totalizar()

    End Sub

    Private Sub Dato(ByVal Linea As String)
        Dim Puntos As Long
        Dim Ini As String
        Dim Fin As String

        Dim pos_B As Long = InStr(Linea, "^B")
        Dim pos_E As Long = InStr(Linea, "^E")
        Dim pos_J As Long = InStr(Linea, "^J")


        If pos_B <> 0 And pos_E <> 0 And pos_J <> 0 Then
            ' Each length stops one character short of the next marker, so "^B3|^Eana|^Jluis"
            ' gives Voto 3, Ini "ana" and Fin "luis". Voto must convert to a number.
            Dim Voto As Long = Mid(Linea, pos_B + 2, pos_E - pos_B - 3)
            Ini = Mid(Linea, pos_E + 2, pos_J - pos_E - 3)
            Fin = Mid(Linea, pos_J + 2, Len(Linea) - pos_J)

            Dim Columna As Data.DataSet = obj_BBO.Puntos_Columna

            ' Maps finishing position to points: 1→10, 2→7, 3→5, 4→4, 5→3, 6–10→2. Any other
            ' position leaves Puntos at 0.
            Select Case Voto
                Case 1
                    Puntos = 10
                Case 2
                    Puntos = 7
                Case 3
                    Puntos = 5
                Case 4
                    Puntos = 4
                Case 5
                    Puntos = 3
                Case 6
                    Puntos = 2
                Case 7
                    Puntos = 2
                Case 8
                    Puntos = 2
                Case 9
                    Puntos = 2
                Case 10
                    Puntos = 2
            End Select

            ' Each name gets the same points under the first cell of Puntos_Columna. The row is
            ' inserted when Puntos_Pk finds none for that name and updated otherwise.
            Dim Dato As Data.DataSet = obj_BBO.Puntos_Pk(Ini)
            If Dato.Tables(0).Rows.Count = 0 Then
                obj_BBO.Puntos_Ins(Ini, Columna.Tables(0).Rows(0).Item(0), Puntos)
            Else
                obj_BBO.Puntos_Upd(Ini, Columna.Tables(0).Rows(0).Item(0), Puntos)
            End If

            Dato = obj_BBO.Puntos_Pk(Fin)
            If Dato.Tables(0).Rows.Count = 0 Then
                obj_BBO.Puntos_Ins(Fin, Columna.Tables(0).Rows(0).Item(0), Puntos)
            Else
                obj_BBO.Puntos_Upd(Fin, Columna.Tables(0).Rows(0).Item(0), Puntos)
            End If
        End If
    End Sub
End Class
