' Empties most base tables of the database at ogConexao, drops a Hardlocks table if present, then
' calls baseCompact twice, reporting progress through pbStatus and gbxStatus. The table list comes
' from loadGrid into gdcOriginal and is read back row by row through gdvOriginal. frmEvent runs
' after each status change so the form updates during the long work. The function returns False
' when loadGrid fails, and also the default False when any exception is caught and its message is
' shown.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Data.SqlClient


Partial Public Class Frm_Ajusta_BD
    Inherits System.Windows.Forms.Form

#Region "Compacta Original"
    Private Function limpaCompactaOriginal() As Boolean
        Try
            Dim vContador As Integer
            Dim vLimpa As String

            pbStatus.Position = 0
            frmEvent()

            If Not loadGrid(gdcOriginal, ogConexao, "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_TYPE") Then
                Return False
            Else
                ' Progress is the fraction of rows done; with 5 rows, row 2 gives 2 / 4 * 100 =
                ' 50.
                For vContador = 0 To gdvOriginal.RowCount - 1
                    ' A single row would make the divisor zero, so progress jumps straight to 100.
                    If gdvOriginal.RowCount - 1 = 0 Then
                        pbStatus.Position = 100
                    Else
                        pbStatus.Position = CInt(vContador / (gdvOriginal.RowCount - 1) * 100)
                    End If
                    frmEvent()

                    ' Matching is by substring, so any table whose name merely contains one of
                    ' these words, such as anything with "NFe", keeps its rows.
                    If InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "Config") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "Funcion") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "TEFADM") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "Meses") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "Plano de Contas") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "CFOP") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "CST") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "Tef Funções ADM") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "ImpressorasCodigos") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "Tabelas Copiar Local") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "Motivo Almoxarifado") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "IBGE") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "Mega_b") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "TSNCLJA0") = 0 And
                        InStr(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "NFe") = 0 Then

                        gbxStatus.Text = "Deletando tabela [" & gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME") & "]"
                        frmEvent()

                        Dim pCon As New SqlConnection(ogConexao)
                        pCon.Open()
                        ' Doubling any closing bracket keeps the whole name, spaces included, as
                        ' one quoted identifier.
                        Dim pCmd As New SqlCommand("DELETE FROM [" & Replace(gdvOriginal.GetRowCellDisplayText(vContador, "TABLE_NAME"), "]", "]]") & "]", pCon)
                        ' Zero removes the command time limit, so large tables are not cut off
                        ' mid-delete.
                        pCmd.CommandTimeout = 0
                        Try
                            pCmd.ExecuteNonQuery()
                        Finally
                            pCon.Close()
                        End Try
                    End If
                Next
            End If

            vLimpa = "IF EXISTS (select * from dbo.sysobjects where type = 'U' and name = 'Hardlocks') DROP TABLE [dbo].[Hardlocks]"
            ' IF EXISTS makes the drop harmless to repeat, so it runs once with each flag value.
            executeQuery(vLimpa, False)
            executeQuery(vLimpa, True)

            pbStatus.Position = 0
            gbxStatus.Text = "Compactando base original..."
            frmEvent()

            baseCompact(ogConexao, 1, 20)
            ' Progress shows 50 after the first compaction pass and 100 after the second.
            pbStatus.Position = 50
            frmEvent()

            baseCompact(ogConexao, 2, 20)
            pbStatus.Position = 100
            frmEvent()
            Return True

        Catch vExceção As Exception
            MsgBox(vExceção.Message)
        End Try
    End Function
#End Region

End Class
