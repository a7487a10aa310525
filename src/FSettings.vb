Imports System.IO.Ports
''' <summary>
''' Fills the combo box with the serial ports on load, ordering COM ports by number, and preselects
''' the name held in Porta. OK copies the selected item into Porta and closes with DialogResult.OK,
''' while Cancel leaves Porta untouched, so callers set Porta before showing the form and read it
''' after OK.
''' </summary>
Public Class FSettings
    Public Porta As String
    Private Sub Preferenze_Load(sender As Object, e As EventArgs) Handles Me.Load

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '         Apertura finestra preferenze                       '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim strPortaCom As String ' variabile di trasporto salvataggio porte
        Dim i As Integer ' Variabile contatore


        ElencoPorte.Items.Clear() ' Pulizia variabile
        ElencoPorte.Sorted = True ' Ordinamento lista porte automatico
        For Each strPortaCom In SerialPort.GetPortNames ' Ciclo riempimento lista porte
            If Len(strPortaCom) > 3 Then
                If Mid(strPortaCom, 1, 3).ToUpper() = "COM" Then ' Se è ua porta COM...
                    ' A zero-padded number tag makes the text sort numeric: COM12 becomes
                    ' "[00012]COM12", which sorts after "[00002]COM2".
                    ElencoPorte.Items.Add(Format(Val(Mid(strPortaCom, 4)), "[00000]") & strPortaCom) ' ...aggiunge "elenco porte"
                Else ' altrimenti...
                    ElencoPorte.Items.Add(strPortaCom) ' ...aggiunge "elenco porte"
                End If
            Else
                ElencoPorte.Items.Add(strPortaCom) '...se no aggiunge "elenco porte"
            End If
        Next ' fine Ciclo riempimento lista porte

        ' Sorting is turned off before the tags are stripped, so COM10 is not re-sorted as text
        ' ahead of COM2.
        ElencoPorte.Sorted = False
        For i = 0 To ElencoPorte.Items.Count - 1 ' riporta all'originale
            If Len(ElencoPorte.Items(i)) > 10 Then
                If Mid(ElencoPorte.Items(i), 1, 1) = "[" And Mid(ElencoPorte.Items(i), 7, 1) = "]" Then ElencoPorte.Items(i) = Mid(ElencoPorte.Items(i), 8)
            End If
        Next
        ' A name that is not in the list gives -1, which leaves nothing selected.
        ElencoPorte.SelectedIndex = ElencoPorte.FindStringExact(Porta)
        ElencoPorte.Sorted = False
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' This is Nothing when no port is selected.
        Porta = ElencoPorte.SelectedItem
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()


    End Sub
End Class
