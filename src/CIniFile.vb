''' <summary>
''' A profile file in plain INI form: [section] lines, each followed by its key=value lines. Setting
''' OpenFile True reads File into memory (a file that does not exist yet opens empty); chiave picks
''' the section and Target the key that Value writes and ValInteger reads. Salva writes every section
''' back to File and Salvato tells whether that worked.
''' </summary>
Public Class CIniFile
    Public File As String
    Public chiave As String
    Public Target As String
    Private _aperto As Boolean
    Private _salvato As Boolean
    Private ReadOnly Sezioni As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' True reads the file; reading it back is False when the file could not be read. False closes
    ''' it and keeps the content, so Salva can still write it.
    ''' </summary>
    Public Property OpenFile As Boolean
        Get
            Return _aperto
        End Get
        Set(value As Boolean)
            _aperto = False
            If value Then
                Sezioni.Clear()
                Try
                    Dim Sezione As Dictionary(Of String, String) = Nothing
                    For Each Riga As String In IO.File.ReadAllLines(File)
                        Riga = Riga.Trim()
                        Dim Uguale As Integer = Riga.IndexOf("="c)
                        If Riga.StartsWith("[") And Riga.EndsWith("]") Then
                            Sezione = Voci(Riga.Substring(1, Riga.Length - 2).Trim())
                        ElseIf Sezione IsNot Nothing And Uguale > 0 Then
                            Sezione(Riga.Substring(0, Uguale).Trim()) = Riga.Substring(Uguale + 1).Trim()
                        End If
                    Next
                    _aperto = True
                Catch ex As IO.FileNotFoundException
                    _aperto = True
                Catch ex As Exception
                End Try
            End If
        End Set
    End Property

    Private Function Voci(Nome As String) As Dictionary(Of String, String)
        If Not Sezioni.ContainsKey(Nome) Then Sezioni(Nome) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Return Sezioni(Nome)
    End Function

    Public WriteOnly Property Value As String
        Set(value As String)
            Voci(chiave)(Target) = value
        End Set
    End Property

    ''' <summary>
    ''' Target's value in the chiave section as an Integer; 0 when it is missing.
    ''' </summary>
    Public ReadOnly Property ValInteger As Integer
        Get
            Dim Valore As String = Nothing
            If Sezioni.ContainsKey(chiave) AndAlso Sezioni(chiave).TryGetValue(Target, Valore) Then Return CInt(Val(Valore))
            Return 0
        End Get
    End Property

    Public Sub Salva()
        Dim Testo As New Text.StringBuilder
        For Each Sezione In Sezioni
            Testo.AppendLine("[" & Sezione.Key & "]")
            For Each Voce In Sezione.Value
                Testo.AppendLine(Voce.Key & "=" & Voce.Value)
            Next
        Next
        Try
            IO.File.WriteAllText(File, Testo.ToString())
            _salvato = True
        Catch ex As Exception
            _salvato = False
        End Try
    End Sub

    Public ReadOnly Property Salvato As Boolean
        Get
            Return _salvato
        End Get
    End Property
End Class
