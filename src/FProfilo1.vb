''' <summary>
''' Modal editor for a CP4profilo: Load copies the profile's language and the function of each of
''' the eight inputs and eight outputs into drop-down lists, and only cmdOK copies the lists back,
''' so closing any other way leaves the profile as it was.
''' </summary>
Public Class FProfilo1

    Private _Porta As String

    ''' <summary>
    ''' Profile being edited; it must be assigned through Profilo before the form is shown, because
    ''' the Load handler reads it straight away without checking for Nothing.
    ''' </summary>
    Private _Profilo As CP4profilo

    Public Property Porta() As String
        Get
            Porta = _Porta
        End Get
        Set(ByVal value As String)
            _Porta = value
        End Set
    End Property

    ''' <summary>
    ''' The caller sets this before ShowDialog and reads it afterwards; when the result is OK it
    ''' holds the language and input/output functions picked by the user.
    ''' </summary>
    Public Property Profilo() As CP4profilo
        Get
            Profilo = _Profilo
        End Get
        Set(ByVal value As CP4profilo)
            _Profilo = value
        End Set
    End Property

    ''' <summary>
    ''' Fills every list and preselects the entry matching the profile, using the same positions
    ''' that cmdOK_Click turns back into enum values, so the item order here and the If chains there
    ''' must be changed together.
    ''' </summary>
    Private Sub FProfilo1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Lstbox As ComboBox
        Dim c As Object
        Dim Indice As Integer

        '----- configurazione linguaggio ------------------------------------------------
        lstLingua.Items.Clear()
        lstLingua.Items.Add("English")
        lstLingua.Items.Add("Italiano")
        ' Zero or a negative stored language selects English (position 0); the list holds only two
        ' items, so the profile is expected to store 0 or 1 here.
        If Profilo.Lingua > 0 Then
            lstLingua.SelectedIndex = Profilo.Lingua
        Else
            lstLingua.SelectedIndex = 0
        End If

        '----- configurazione funzione ingressi -----------------------------------------
        For Each c In InputBox.Controls
            ' InputBox also holds the Input0n labels, so only the combo boxes are handled; their
            ' order in Controls (07 first, as added) does not matter because the index comes from
            ' the name.
            If TypeOf c Is ComboBox Then
                Lstbox = c
                ' The channel number is the last two characters of the control's name, e.g.
                ' "FunIn07" gives "07", Val gives 7, and the list drives Profilo.FunzioneInput(7);
                ' renaming a combo box breaks this link.
                Indice = Val(Microsoft.VisualBasic.Right(Lstbox.Name, 2))

                ' Clearing first guarantees exactly ten entries, so list position n always stands
                ' for the nth function in the If chain below.
                Lstbox.Items.Clear()
                Lstbox.Items.Add("Not used")
                Lstbox.Items.Add("Start signal")
                Lstbox.Items.Add("Start/stop signal")
                Lstbox.Items.Add("Run pulse")
                Lstbox.Items.Add("Reset rejected")
                Lstbox.Items.Add("TDC (Top dead center) Ready position")
                Lstbox.Items.Add("Enable")
                Lstbox.Items.Add("Not-emergecy")
                Lstbox.Items.Add("Not air pressure")
                Lstbox.Items.Add("Barrier")

                ' Separate If tests rather than ElseIf, but the enum values are distinct, so at
                ' most one matches; a stored value matching none leaves SelectedIndex at -1 after
                ' the clear, showing an empty box.
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_NC Then
                    Lstbox.SelectedIndex = 0
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_START Then
                    Lstbox.SelectedIndex = 1
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_STARTSTOP Then
                    Lstbox.SelectedIndex = 2
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_RUN Then
                    Lstbox.SelectedIndex = 3
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_RESET Then
                    Lstbox.SelectedIndex = 4
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_TDC Then
                    Lstbox.SelectedIndex = 5
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_ENABLE Then
                    Lstbox.SelectedIndex = 6
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_FUNGO Then
                    Lstbox.SelectedIndex = 7
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_NO_ARIA Then
                    Lstbox.SelectedIndex = 8
                End If
                If Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_BARRIERA Then
                    Lstbox.SelectedIndex = 9
                End If
            End If
        Next
        '----- configurazione funzione ingressi (caricamento) ------------------------

        '----- configurazione funzione uscite -----------------------------------------
        For Each c In OutputBox.Controls
            ' Same scheme as the inputs, with fifteen output functions; the labels in OutputBox
            ' are skipped by the type test.
            If TypeOf c Is ComboBox Then
                Lstbox = c
                ' E.g. "FunOut04" yields 4, so this list edits Profilo.FunzioneOutput(4).
                Indice = Val(Microsoft.VisualBasic.Right(Lstbox.Name, 2))

                Lstbox.Items.Clear()
                Lstbox.Items.Add("Not used")
                Lstbox.Items.Add("Green light")
                Lstbox.Items.Add("Red light")
                Lstbox.Items.Add("Beeper")
                Lstbox.Items.Add("Green/stop light")
                Lstbox.Items.Add("Enable/stop valve")
                Lstbox.Items.Add("Go/Press valve")
                Lstbox.Items.Add("Working")
                Lstbox.Items.Add("Booster/Contact")
                Lstbox.Items.Add("Close the door")
                Lstbox.Items.Add("Open the door")
                Lstbox.Items.Add("Set point 0")
                Lstbox.Items.Add("Set point 1")
                Lstbox.Items.Add("Set point 2")
                Lstbox.Items.Add("Set point 3")

                ' Positions 0 to 14 map one-to-one onto the OutputType values tested here, in this
                ' order; the identical order is used when saving.
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_NC Then
                    Lstbox.SelectedIndex = 0
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_GREEN Then
                    Lstbox.SelectedIndex = 1
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_RED Then
                    Lstbox.SelectedIndex = 2
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_BEEPER Then
                    Lstbox.SelectedIndex = 3
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_GREENSTOP Then
                    Lstbox.SelectedIndex = 4
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_STOP Then
                    Lstbox.SelectedIndex = 5
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_GOPRESS Then
                    Lstbox.SelectedIndex = 6
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_WORKING Then
                    Lstbox.SelectedIndex = 7
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_BOOSTER Then
                    Lstbox.SelectedIndex = 8
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_CLOSE_DOOR Then
                    Lstbox.SelectedIndex = 9
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_OPEN_DOOR Then
                    Lstbox.SelectedIndex = 10
                End If
                ' The last four positions hold the set-point entries, and each of them is paired
                ' with the OUT_SETPOINT value tested at that position, both here and in
                ' cmdOK_Click.
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_SETPOINT1 Then
                    Lstbox.SelectedIndex = 11
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_SETPOINT2 Then
                    Lstbox.SelectedIndex = 12
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_SETPOINT3 Then
                    Lstbox.SelectedIndex = 13
                End If
                If Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_SETPOINT4 Then
                    Lstbox.SelectedIndex = 14
                End If
            End If
        Next
        '----- configurazione funzione uscite (caricamento) ------------------------

    End Sub

    ''' <summary>
    ''' Writes the dialog's choices into Profilo, then closes with OK; the button has no
    ''' DialogResult of its own in the designer, so the result is set here.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim Lstbox As ComboBox
        Dim c As Object
        Dim Indice As Integer

        ' Load always selects an item, so this stores 0 for English or 1 for Italiano.
        Profilo.Lingua = lstLingua.SelectedIndex

        '----- configurazione funzione ingressi -------------------------------------------
        For Each c In InputBox.Controls
            If TypeOf c Is ComboBox Then
                Lstbox = c
                Indice = Val(Microsoft.VisualBasic.Right(Lstbox.Name, 2))

                ' The position chosen is turned back into the enum value paired with it in Load; a
                ' list still at -1 (a stored value that had no entry) matches nothing, so that
                ' channel's stored function is left unchanged.
                If Lstbox.SelectedIndex = 0 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_NC
                End If
                If Lstbox.SelectedIndex = 1 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_START
                End If
                If Lstbox.SelectedIndex = 2 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_STARTSTOP
                End If
                If Lstbox.SelectedIndex = 3 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_RUN
                End If
                If Lstbox.SelectedIndex = 4 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_RESET
                End If
                If Lstbox.SelectedIndex = 5 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_TDC
                End If
                If Lstbox.SelectedIndex = 6 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_ENABLE
                End If
                If Lstbox.SelectedIndex = 7 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_FUNGO
                End If
                If Lstbox.SelectedIndex = 8 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_NO_ARIA
                End If
                If Lstbox.SelectedIndex = 9 Then
                    Profilo.FunzioneInput(Indice) = CP4profilo.InputType.IN_BARRIERA
                End If

            End If
        Next
        '----- configurazione funzione ingressi (salvataggio) ------------------------

        '----- configurazione funzione uscite -------------------------------------------
        For Each c In OutputBox.Controls
            If TypeOf c Is ComboBox Then
                Lstbox = c
                Indice = Val(Microsoft.VisualBasic.Right(Lstbox.Name, 2))

                ' Position n is written as the nth OutputType of the chain, mirroring the chain in
                ' Load, so items cannot be inserted or reordered in only one place.
                If Lstbox.SelectedIndex = 0 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_NC
                End If
                If Lstbox.SelectedIndex = 1 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_GREEN
                End If
                If Lstbox.SelectedIndex = 2 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_RED
                End If
                If Lstbox.SelectedIndex = 3 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_BEEPER
                End If
                If Lstbox.SelectedIndex = 4 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_GREENSTOP
                End If
                If Lstbox.SelectedIndex = 5 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_STOP
                End If
                If Lstbox.SelectedIndex = 6 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_GOPRESS
                End If
                If Lstbox.SelectedIndex = 7 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_WORKING
                End If
                If Lstbox.SelectedIndex = 8 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_BOOSTER
                End If
                If Lstbox.SelectedIndex = 9 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_CLOSE_DOOR
                End If
                If Lstbox.SelectedIndex = 10 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_OPEN_DOOR
                End If
                If Lstbox.SelectedIndex = 11 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_SETPOINT1
                End If
                If Lstbox.SelectedIndex = 12 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_SETPOINT2
                End If
                If Lstbox.SelectedIndex = 13 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_SETPOINT3
                End If
                If Lstbox.SelectedIndex = 14 Then
                    Profilo.FunzioneOutput(Indice) = CP4profilo.OutputType.OUT_SETPOINT4
                End If

            End If
        Next
        '----- configurazione funzione uscite (salvataggio) ------------------------

        DialogResult = DialogResult.OK
        ' Setting DialogResult first makes ShowDialog return OK to the caller once the form
        ' closes.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only sets the result and closes; nothing is written, so Profilo keeps the values it had
    ''' before the dialog opened.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
