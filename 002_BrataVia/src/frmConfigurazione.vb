Imports ADODB
Imports System.Security.Cryptography
Public Class FrmConfigurazione

    Private Sub SalvaToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalvaToolStripButton.Click
        If GrdConfig.Rows.Count = 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlook", Nothing)
        Else
            Dim vet() As String
            ' The grid's last row is the blank new-row placeholder, so it is left out: 3 filled
            ' rows give Count 4 and slots 0..2.
            ReDim Preserve vet(GrdConfig.Rows.Count - 1 - 1)
            Dim i As Integer
            Dim riga As String
            Dim colonna As Integer
            For i = 0 To (GrdConfig.Rows.Count - 1) - 1
                riga = ""
                colonna = 0
                While colonna <= 3
                    ' Each row becomes four fields, each followed by ";", so "a;b;c;d;" splits
                    ' back into five items. The fifth, empty item lands in the Test column, which
                    ' shows "..." anyway. The password (column 2) is stored protected by Cifra.
                    riga = riga & If(colonna = 2, Cifra(GrdConfig.Item(colonna, i).Value), GrdConfig.Item(colonna, i).Value) & ";"
                    colonna = colonna + 1
                End While
                vet(i) = riga
            Next
            ' A String array is stored as a multi-string value, which is what Load reads back as
            ' String().
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlook", vet)
        End If
        MsgBox("Configurazione salvata", vbInformation + vbOKOnly, "VelvirexLex")
    End Sub

    Private Sub FrmConfigurazione_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This is Nothing when the key or value does not exist yet, and the grid then starts
        ' empty.
        Dim vet() As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlook", Nothing)
        Dim riga As String()
        Dim i As Long
        If Not vet Is Nothing Then
            For i = LBound(vet) To UBound(vet)
                riga = Split(vet(i), ";")
                riga(2) = Decifra(riga(2))
                GrdConfig.Rows.Add(riga)
            Next
        End If
    End Sub

    Private Sub GrdConfig_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GrdConfig.CellContentClick
        Dim cnn As New Connection
        ' Row -1 is the header; column 4 is the Test button.
        If e.RowIndex > -1 And e.ColumnIndex = 4 Then
            Try
                Cursor.Current = Cursors.WaitCursor
                cnn.ConnectionString = "Driver={SQL Server};" & _
                        "Server=" & GrdConfig.Rows(e.RowIndex).Cells("Column2").Value & ";" & _
                        "Database=" & GrdConfig.Rows(e.RowIndex).Cells("Column4").Value & ";" & _
                        "Persist Security Info=True;" & _
                        "PWD=" & GrdConfig.Rows(e.RowIndex).Cells("Column3").Value & ";" & _
                        "UID=" & GetSetting("VelvirexLex", "Percorsi", "UtenteDB", "sa")
                ' The connection is opened and closed at once, only to check the server, database
                ' and password of the UtenteDB login (sa unless set).
                cnn.Open()
                cnn.Close()
                Cursor.Current = Cursors.Default
                MsgBox("Parametri di connessione corretti", vbInformation + vbOKOnly, "VelvirexLex")
            Catch ex As Exception
                Cursor.Current = Cursors.Default
                MsgBox(ex.ToString, vbExclamation)
            End Try
        End If
    End Sub

    Private Sub BtnEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEsporta.Click
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.InitialDirectory = "c:\"
        saveFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            Using sw As New System.IO.StreamWriter(saveFileDialog1.FileName)
                Dim i As Integer
                Dim riga As String
                Dim colonna As Integer
                ' Uses the same Count - 2 bound as saving, to skip the new-row placeholder.
                For i = 0 To GrdConfig.Rows.Count - 2
                    riga = ""
                    colonna = 0
                    While colonna <= 3
                        riga = riga & GrdConfig.Item(colonna, i).Value & ";"
                        colonna = colonna + 1
                    End While
                    sw.WriteLine(riga)
                Next
                sw.Close()
            End Using
        End If
    End Sub

    Private Sub BtnImporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImporta.Click
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.InitialDirectory = "c:\"
        openFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        openFileDialog1.FilterIndex = 1
        openFileDialog1.RestoreDirectory = True
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                Dim line As String
                Dim str As String()
                Using sr As New System.IO.StreamReader(openFileDialog1.FileName)
                    ' Importing replaces the grid's rows. Nothing reaches the registry until Salva
                    ' is clicked; on a read error the grid shows the saved configurations again.
                    GrdConfig.Rows.Clear()
                    Do
                        line = sr.ReadLine()
                        If Not line Is Nothing Then
                            str = Split(line, ";")
                            GrdConfig.Rows.Add(str)
                        End If
                    Loop Until line Is Nothing
                    sr.Close()
                End Using
            Catch ex As Exception
                GrdConfig.Rows.Clear()
                FrmConfigurazione_Load(Me, EventArgs.Empty)
                MsgBox(ex.Message, vbExclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Protects a configuration's password for the current user (DPAPI) before it goes to the
    ''' registry. The Base64 text holds no ";", so the row still splits into the same fields.
    ''' </summary>
    Public Shared Function Cifra(ByVal Password As String) As String
        Return Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(Password & ""), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' Undoes Cifra. A password saved before it was protected is returned as it is.
    ''' </summary>
    Public Shared Function Decifra(ByVal Password As String) As String
        Try
            Return System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(Password), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As Exception
            Return Password
        End Try
    End Function
End Class
