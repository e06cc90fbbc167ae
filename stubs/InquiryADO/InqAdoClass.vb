' Stand-in for VelvirexLex's InquiryADO component (ProgId "InquiryADO.InqAdoClass"):
' a modal lookup that runs a query over ODBC and returns one column of the chosen row.
Imports System.Data.Odbc
Imports System.Runtime.InteropServices

<ProgId("InquiryADO.InqAdoClass")>
Public Class InqAdoClass

    ''' <summary>
    ''' Runs Sql over ODBC with Connessione, shows the rows in FrmInquiry (filter on CampoRicerca) and
    ''' returns the chosen row's value at column ColonnaRitorno as text; "" when cancelled or on error.
    ''' Campi and NomeInquiry are accepted and not used.
    ''' </summary>
    Public Function ApriInquiryPrat(ByVal Sql As String, ByVal Campi As String, ByVal CampoRicerca As String,
                                    ByVal Titolo As String, ByVal NomeInquiry As String, ByVal ColonnaRitorno As Integer,
                                    ByVal Colore As Integer, ByVal Connessione As String) As String
        Dim Dati As New DataTable
        Try
            Using Da As New OdbcDataAdapter(Sql, Connessione)
                Da.Fill(Dati)
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return ""
        End Try

        Using F As New FrmInquiry
            F.Text = Titolo
            F.Imposta(Dati, CampoRicerca.Replace("[", "").Replace("]", "").Trim(), ColonnaRitorno,
                      ColorTranslator.FromOle(Colore))
            F.ShowDialog()
            Return F.Risultato
        End Using
    End Function

End Class
