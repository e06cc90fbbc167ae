' Stand-in for VelvirexLex's InquiryADO component: the lookup form behind InqAdoClass.ApriInquiryPrat.
Public Class FrmInquiry

    Private Dati As DataTable
    Private Campo As String
    Private Colonna As Integer

    ''' <summary>The chosen value ("" when cancelled).</summary>
    Public Risultato As String = ""

    Public Sub Imposta(ByVal Tabella As DataTable, ByVal CampoRicerca As String, ByVal ColonnaRitorno As Integer,
                       ByVal Colore As Color)
        Dati = Tabella
        Campo = CampoRicerca
        Colonna = ColonnaRitorno
        LblCerca.Text = "Cerca (" & Campo & "):"
        GrdRisultati.AlternatingRowsDefaultCellStyle.BackColor = Colore
        GrdRisultati.DataSource = Dati.DefaultView
    End Sub

    Private Sub TxtCerca_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TxtCerca.TextChanged
        If Not Dati.Columns.Contains(Campo) Then Exit Sub
        If TxtCerca.Text = "" Then
            Dati.DefaultView.RowFilter = ""
        Else
            Dim Testo As String = ""
            For Each C As Char In TxtCerca.Text
                Select Case C
                    Case "'"c : Testo &= "''"
                    Case "*"c, "%"c, "["c, "]"c : Testo &= "[" & C & "]"
                    Case Else : Testo &= C
                End Select
            Next
            Dati.DefaultView.RowFilter = "Convert([" & Campo & "], 'System.String') LIKE '%" & Testo & "%'"
        End If
    End Sub

    Private Sub BtnScegli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnScegli.Click
        Dim Riga As DataRowView = Nothing
        If GrdRisultati.CurrentRow IsNot Nothing Then Riga = TryCast(GrdRisultati.CurrentRow.DataBoundItem, DataRowView)
        If Riga IsNot Nothing Then Risultato = Convert.ToString(Riga(Colonna)) Else Risultato = ""
        DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnAnnulla.Click
        Risultato = ""
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub GrdRisultati_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles GrdRisultati.CellDoubleClick
        If e.RowIndex >= 0 Then BtnScegli.PerformClick()
    End Sub

End Class
