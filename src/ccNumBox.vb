' A TextBox that holds one optional Double and keeps its text in a fixed layout of sign, integer
' digits, decimal separator, fraction digits and an optional unit, so the user edits only digits
' and the sign. m_Number holds the value: CreateText renders it, and SetText overlays the prompt
' characters recorded in m_PromptCharIndex and restores the cursor. Key-down messages are caught
' in PreProcessMessage and turned into a new value by ProcessKeyDown, ClearSelection,
' ClearBackspace or OneStep, instead of letting the base TextBox edit the text. SetMaskParams
' derives every mask position from sign, digit counts and alignment, and it resizes
' m_PromptCharIndex, so it must run before rendering after any of those settings change. Edits
' that would leave MinValue..MaxValue are discarded, and the paths that change the stored number
' raise NumberChanged.
Imports System.ComponentModel

' NumEdit
' Die einzig gültigen Zeichen in NumEdit sind Ziffern, Vorzeichen und ein Dezimaltrennzeichen
' dahinter werden entsprechend Vorkommastellen PreDecimalDigits und Nachkommastellen PostDecimalDigits,
' das Prompt-Zeichen PromptChar und/oder Unit der Physikalischen Einheit angefügt.

' Es soll nur eine Zahl im Number angezeigt werden oder das Prompt-Zeichen,
' damit soll verhindert werden, daß z.B. durch Löschen/Überschreiben des Dezimaltrennzeichen
' oder versehentliches Mitmarkieren der physikalischen Einheit inkorrekte Werte entstehen.

' Die handelsübliche Mausbedienung unter Windows muß funktionieren. 'btnClick' Markieren, Löschen und Überschreiben

' Um auch Anwendern entgegen zu kommen, die in die anfängliche Darstellung 338,48 die nicht vorhandenen Vorkommastellen
' nach den bisher vorhandenen eingeben möchten, soll schon beim 1. Tastendruck die Zahl keine 4-stellige mehr sein dürfen
' => würde 3 Stellen bei 'Prekomma' ergeben, Utzer würden also mit jeder weiteren Stelle nach rechts wandern,
' bei Undo alle Einträge zu streichen wäre lästig

<DesignerCategory("")>
Public Class ccNumBox
    Inherits TextBox

    ''' <summary>
    ''' Raised by the Number setter on every assignment, even with an unchanged or out-of-range
    ''' value. Also raised by each editing path that replaces the stored number, and by CreateText
    ''' when it drops a value too wide for the digits.
    ''' </summary>
    Public Event NumberChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Win32 key-down message id; PreProcessMessage handles only this message itself and passes all
    ''' others to the base class.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100

    ''' <summary>
    ''' Maps top-row and numpad digit keys to the digit they type, so both keyboards feed
    ''' ProcessKeyDown the same character.
    ''' </summary>
    Private ReadOnly m_NumberDic As New Dictionary(Of Keys, Char) From
        {
            {Keys.D0, "0"c},
            {Keys.D1, "1"c},
            {Keys.D2, "2"c},
            {Keys.D3, "3"c},
            {Keys.D4, "4"c},
            {Keys.D5, "5"c},
            {Keys.D6, "6"c},
            {Keys.D7, "7"c},
            {Keys.D8, "8"c},
            {Keys.D9, "9"c},
            {Keys.NumPad0, "0"c},
            {Keys.NumPad1, "1"c},
            {Keys.NumPad2, "2"c},
            {Keys.NumPad3, "3"c},
            {Keys.NumPad4, "4"c},
            {Keys.NumPad5, "5"c},
            {Keys.NumPad6, "6"c},
            {Keys.NumPad7, "7"c},
            {Keys.NumPad8, "8"c},
            {Keys.NumPad9, "9"c}
        }

    ''' <summary>
    ''' Sign keys from the main keyboard and the numpad; ProcessKeyDown also uses the OemMinus entry
    ''' as the minus character when checking for negative zero.
    ''' </summary>
    Private ReadOnly m_SignDic As New Dictionary(Of Keys, Char) From
        {
            {Keys.Oemplus, "+"c},
            {Keys.Add, "+"c},
            {Keys.OemMinus, "-"c},
            {Keys.Subtract, "-"c}
        }

    ''' <summary>
    ''' Kept equal to PostDecimalDigits &gt; 0 by its setter, so a box without fraction digits has
    ''' no separator position in the mask.
    ''' </summary>
    Private m_HasSeparator As Boolean = True    ' Trenner aktiv

    ''' <summary>
    ''' 0, or 1 when the text is left-aligned, because AlignText then puts a leading space before
    ''' the mask.
    ''' </summary>
    Private m_MaskStartIndex As Integer         ' Startposition der Maske
    Private m_MaskLength As Integer             ' Länge der Maske
    ''' <summary>
    ''' Absolute text index of the separator. With defaults and left alignment it is 1 + 2 + 1 = 4.
    ''' </summary>
    Private m_SeparatorIndex As Integer         ' Index des Dezimaltrenners
    Private m_SignLength As Integer             ' Länge des Vorzeichens
    ''' <summary>
    ''' One unit of the last fraction digit, e.g. 0.01 for two fraction digits; it is the step size
    ''' of OneStep.
    ''' </summary>
    Private m_SmallValue As Double              ' kleinster Schritt
    ''' <summary>
    ''' Largest magnitude the digits can show, e.g. 10^2 - 0.01 = 99.99; OneStep clamps its range to
    ''' it.
    ''' </summary>
    Private m_MaxAbsoluteValue As Double        ' größter absoluter Wert
    ''' <summary>
    ''' One flag per mask position (sign, digits, separator), relative to m_MaskStartIndex. True
    ''' means that position shows PromptChar instead of the digit CreateText produced, so a partly
    ''' typed number stays visibly incomplete.
    ''' </summary>
    Private m_PromptCharIndex() As Boolean      ' Position der Prompt-Character

    Private m_HasSign As Boolean = True         ' Vorzeichen aktiv
    Private m_MinValue As Double = -99.99       ' kleinster Wert
    Private m_MaxValue As Double = 99.99        ' größter Wert
    ''' <summary>
    ''' Setting stores the value rounded to PostDecimalDigits when it lies within
    ''' MinValue..MaxValue, and Nothing otherwise. It then re-renders and selects the whole mask if
    ''' the box has focus.
    ''' </summary>
    <Browsable(False)>
    <Category("Daten")>
    Public Property Number As Double?
        Get
            Return m_Number
        End Get
        Set(value As Double?)
            If value.HasValue AndAlso value.Value >= m_MinValue AndAlso value.Value <= m_MaxValue Then
                m_Number = Math.Round(value.Value, m_PostDecimalDigits)
            Else
                m_Number = Nothing
            End If

            SetText(KeyDown:=False)
            RaiseEvent NumberChanged(Me, New EventArgs)
        End Set
    End Property
    ''' <summary>
    ''' Nothing means no number; it is rendered as blanks or prompts, and IsInputError reports it.
    ''' </summary>
    Private m_Number As Double? = Nothing ' gesetzte Zahl - <Nothing> möglich
    Private m_PreDecimalDigits As Integer = 2   ' Vorkommastellen
    Private m_PostDecimalDigits As Integer = 2  ' Nachkommastellen
    Private m_HasSpace As Boolean = True        ' Leerzeichen aktiv
    Private m_ShowLeadingZeros As Boolean       ' führende Nullen anzeigen
    Private m_PromptChar As Char = "_"c     ' Zeichen zur Eingabeaufforderung
    <Browsable(True)>
    <Category("Darstellung")>
    <Description("Zeichen zur Eingabeaufforderung")>
    <DefaultValue("_")>
    Public Property PromptChar() As Char
        Get
            Return m_PromptChar
        End Get
        Set(value As Char)
            ' An invalid character, the current PasswordChar or the decimal separator is ignored
            ' silently. The separator must differ because ProcessKeyDown and ClearSelection
            ' recognise the separator position by its character.
            If MaskedTextProvider.IsValidPasswordChar(value) AndAlso value <> MyBase.PasswordChar _
                AndAlso value <> CultureManager.DecimalSeparator Then m_PromptChar = value
        End Set
    End Property
    <Browsable(True)>
    <Category("Verhalten")>
    <Description("Minimalwert der Eingabe")>
    <DefaultValue(-99.99)>
    Public Property MinValue() As Double
        Get
            Return m_MinValue
        End Get
        Set(value As Double)
            ' A new minimum above the current number is ignored, so the stored number always stays
            ' within the range.
            If m_Number.HasValue AndAlso m_Number.Value < value Then Exit Property
            m_MinValue = value
        End Set
    End Property
    <Browsable(True)>
    <Category("Verhalten")>
    <Description("Maximalwert der Eingabe")>
    <DefaultValue(99.99)>
    Public Property MaxValue() As Double
        Get
            Return m_MaxValue
        End Get
        Set(value As Double)
            ' Same guard as MinValue: a maximum below the current number is ignored.
            If m_Number.HasValue AndAlso m_Number.Value > value Then Exit Property
            m_MaxValue = value
        End Set
    End Property
    <Browsable(True)>
    <Category("Verhalten")>
    <Description("Vorzeichenindikator")>
    <DefaultValue(True)>
    Public Property HasSign() As Boolean
        Get
            Return m_HasSign
        End Get
        Set(value As Boolean)
            m_HasSign = value
            ' Removing the sign makes a negative number positive, because the mask has no place
            ' left to show the minus.
            If m_Number.HasValue AndAlso Not m_HasSign Then
                m_Number = Math.Abs(m_Number.Value)
                RaiseEvent NumberChanged(Me, New EventArgs)
            End If
            ' Sign length changes every mask index, so the mask is recomputed before rendering.
            SetMaskParams()
            SetText(KeyDown:=False)
        End Set
    End Property
    <Browsable(True)>
    <Category("Darstellung")>
    <Description("Anzahl Vorkommastellen")>
    <DefaultValue(2)>
    Public Property PreDecimalDigits() As Integer
        Get
            Return m_PreDecimalDigits
        End Get
        Set(value As Integer)
            ' Negative counts are taken as their magnitude. A stored number too wide for the new
            ' count is shown as '#' by CreateText, which also clears it.
            m_PreDecimalDigits = Math.Abs(value)
            SetMaskParams()
            SetText(KeyDown:=False)
        End Set
    End Property
    <Browsable(True)>
    <Category("Darstellung")>
    <Description("Anzahl Nachkommastellen")>
    <DefaultValue(2)>
    Public Property PostDecimalDigits() As Integer
        Get
            Return m_PostDecimalDigits
        End Get
        Set(value As Integer)
            ' Zero fraction digits also switches the separator off, which SetMaskParams reads to
            ' size the mask.
            m_PostDecimalDigits = Math.Abs(value)
            m_HasSeparator = m_PostDecimalDigits > 0
            SetMaskParams()
            SetText(KeyDown:=False)
        End Set
    End Property
    <Browsable(True)>
    <Category("Darstellung")>
    <Description("Einheit")>
    <DefaultValue("")>
    Public Property UnitText() As String
        Get
            Return m_UnitText
        End Get
        Set(value As String)
            m_UnitText = value
            SetText(KeyDown:=False)
        End Set
    End Property
    Private m_UnitText As String = String.Empty ' Einheit
    <Browsable(True)>
    <Category("Darstellung")>
    <Description("Leerzeichen zwischen Number und UnitText")>
    <DefaultValue(True)>
    Public Property HasSpace() As Boolean
        Get
            Return m_HasSpace
        End Get
        Set(value As Boolean)
            m_HasSpace = value
            SetText(KeyDown:=False)
        End Set
    End Property
    <Browsable(True)>
    <Category("Darstellung")>
    <Description("Anzeige führender Nullen")>
    <DefaultValue(False)>
    Public Property ShowLeadingZeros() As Boolean
        Get
            Return m_ShowLeadingZeros
        End Get
        Set(value As Boolean)
            m_ShowLeadingZeros = value
            SetText(KeyDown:=False)
        End Set
    End Property
    <Browsable(False)>
    Public ReadOnly Property IsInputError() As Boolean
        Get
            ' Uses non-short-circuit And; a disabled box never reports an error, even when empty.
            Return Me.Enabled And Not m_Number.HasValue
        End Get
    End Property
    ''' <summary>
    ''' One ErrorProvider per box, created in the constructor with blinking switched off.
    ''' </summary>
    Private ReadOnly m_ErrProv As ErrorProvider

    ''' <summary>
    ''' Read only when ErrorMessage is set, so it must be assigned before the message to affect the
    ''' icon position.
    ''' </summary>
    Private m_ErrProvAlignLeft As Boolean

    <Browsable(True)>
    <Category("Darstellung")>
    <Description("ErrorProviderIcon links der TextBox anordnen")>
    <DefaultValue(False)>
    Public WriteOnly Property ErrProvAlignLeft As Boolean
        Set(value As Boolean)
            m_ErrProvAlignLeft = value
        End Set
    End Property


    <Browsable(True)>
    <Category("Darstellung")>
    <Description("Text des ErrorProvider")>
    <DefaultValue("")>
    Public WriteOnly Property ErrorMessage() As String
        Set(value As String)
            ' The left layout sets both alignment and padding. The other branch sets only the
            ' padding and keeps whatever alignment the provider has.
            If m_ErrProvAlignLeft Then
                m_ErrProv.SetIconAlignment(Me, ErrorIconAlignment.MiddleLeft)
                m_ErrProv.SetIconPadding(Me, 6)
            Else
                m_ErrProv.SetIconPadding(Me, 3)
            End If
            m_ErrProv.SetError(Me, value)

            ' ErrProv hat leider keinen Event 
            If Not String.IsNullOrEmpty(value) Then My.Computer.Audio.Play(My.Resources.WinBalloon, AudioPlayMode.Background)
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer because the displayed text is derived from Number; an empty
    ''' assignment also clears the number.
    ''' </summary>
    <Browsable(False)>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' A non-empty string is shown but not parsed, so m_Number keeps its old value.
            If String.IsNullOrEmpty(value) Then m_Number = Nothing
            MyBase.Text = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        ' An empty menu replaces the default Cut/Paste menu, whose commands would change the text
        ' without going through the mask logic.
        Me.ContextMenuStrip = New ContextMenuStrip() ' die Befehle aus NumbEdit unterdrücken
        Multiline = False
        ' Turns off clipboard and undo shortcuts for the same reason.
        Me.ShortcutsEnabled = False

        ' Must run before anything reads m_PromptCharIndex, which it allocates.
        SetMaskParams()

        m_ErrProv = New ErrorProvider
        m_ErrProv.BlinkStyle = ErrorBlinkStyle.NeverBlink
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)

        ' A stored number is shown in full, so no position keeps a prompt.
        If m_Number.HasValue Then
            For k As Integer = 0 To m_MaskLength - 1
                m_PromptCharIndex(k) = False
            Next
        Else
            ' An empty box shows a prompt in every digit and sign position. With defaults and unit
            ' "mm" s is "___,__ mm"; the flags for mask positions 0..5 become T,T,T,F,T,T (only
            ' the separator is false), and the text gets the alignment padding.
            Dim s = New String(m_PromptChar, m_SignLength + m_PreDecimalDigits)
            If m_HasSeparator Then s &= CultureManager.DecimalSeparator
            s = s & New String(m_PromptChar, m_PostDecimalDigits)
            If Not String.IsNullOrEmpty(m_UnitText) Then s = s & IIf(m_HasSpace, " ", String.Empty) & m_UnitText
            For k As Integer = 0 To m_MaskLength - 1
                m_PromptCharIndex(k) = (s(k) = m_PromptChar)
            Next
            Text = AlignText(s)
        End If

        ' Menüaufruf durch Markierung unterdrücken
        MyBase.Select(m_MaskStartIndex, m_MaskLength)
    End Sub

    ''' <summary>
    ''' Replaces the base word selection with the whole mask, so a double click never selects part
    ''' of a number or the unit.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)

        ' wir haben es mit einer Zahl zu tun, da ist eine Teilmarkierung verboten
        MyBase.Select(m_MaskStartIndex, m_MaskLength)
    End Sub

    ''' <summary>
    ''' Left alignment adds or removes the leading pad, shifting every mask index by one, so the
    ''' mask is rebuilt and the text re-rendered.
    ''' </summary>
    Protected Overrides Sub OnTextAlignChanged(e As EventArgs)
        MyBase.OnTextAlignChanged(e)

        SetMaskParams()
        SetText(KeyDown:=False)
    End Sub

    ''' <summary>
    ''' Only a focused box reacts, so scrolling a form over an unfocused box leaves its value alone.
    ''' The sign of Delta picks the step direction.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)

        If Me.Focused Then OneStep(e.Delta)
    End Sub

    Protected Overrides Sub OnValidated(e As EventArgs)
        MyBase.OnValidated(e)

        ' Clear removes the one error that this box's provider holds. Unlike SetError, it creates
        ' nothing for a box that never had one, where Mono adds an icon window to the parent and
        ' lays it out again: slow for the whole table, which closing the form validates.
        m_ErrProv.Clear()

        ' Rechtsverschieben der Zahl, wenn Vorkommastellen links frei
        PreDecimalRightShift()
        ' Rendered straight from CreateText, without the prompt overlay, so leaving the box shows
        ' the plain formatted number or blanks.
        Text = CreateText()
    End Sub

    ''' <summary>
    ''' Returns True for every key it handles or swallows, so the base TextBox never inserts
    ''' characters itself. Only Tab, Left/Right and Enter are passed on to the base.
    ''' </summary>
    Public Overrides Function PreProcessMessage(ByRef msg As Message) As Boolean
        If msg.Msg <> WM_KEYDOWN Then Return MyBase.PreProcessMessage(msg)

        ' WParam carries the bare virtual-key code without modifier bits; the modifiers are read
        ' separately from Control.ModifierKeys.
        Dim key As Keys = msg.WParam.ToInt32()
        ' A digit key with only Shift held is excluded, since on many layouts it types a symbol.
        Dim isNum As Boolean = m_NumberDic.ContainsKey(key) AndAlso Control.ModifierKeys <> Keys.Shift
        ' The second test matches the base key when DecimalSeparatorKey is defined with the Shift
        ' flag; Keys.Decimal is the numpad separator.
        Dim isSep As Boolean = key = CultureManager.DecimalSeparatorKey OrElse (key Or Keys.Shift) = CultureManager.DecimalSeparatorKey _
                               OrElse key = Keys.Decimal
        ' AndAlso binds tighter than OrElse: the main-keyboard minus counts only without Shift
        ' alone, and the numpad minus always counts.
        Dim isMinus As Boolean = key = Keys.OemMinus AndAlso Control.ModifierKeys <> Keys.Shift OrElse key = Keys.Subtract
        Dim isPlus As Boolean = key = Keys.Oemplus AndAlso Control.ModifierKeys <> Keys.Shift OrElse key = Keys.Add
        Dim isHome As Boolean = key = Keys.Home
        Dim isEnd As Boolean = key = Keys.End
        Dim isEnter As Boolean = key = Keys.Enter
        Dim isDel As Boolean = key = Keys.Delete
        Dim isBS As Boolean = key = Keys.Back
        Dim isTab As Boolean = key = Keys.Tab
        Dim isSpace As Boolean = key = Keys.Space
        Dim isHorzArrow As Boolean = key = Keys.Left OrElse key = Keys.Right
        Dim isVertArrow As Boolean = key = Keys.Up OrElse key = Keys.Down

        Dim handled As Boolean
        If isTab OrElse isHorzArrow Then
            handled = MyBase.PreProcessMessage(msg)
        ElseIf isHome Then
            MyBase.SelectionStart = m_MaskStartIndex
            Me.SelectionLength = 0
            handled = True
        ElseIf isEnd Then
            MyBase.SelectionStart = m_MaskStartIndex + m_MaskLength
            Me.SelectionLength = 0
            handled = True
        ElseIf isEnter Then
            ' Enter is rewritten to Tab before the base call, so it moves focus like a Tab press.
            msg.WParam = New IntPtr(Keys.Tab)
            handled = MyBase.PreProcessMessage(msg)
        ElseIf isDel Then
            ' Delete with no selection removes the one character to the right of the cursor.
            If Me.SelectionLength = 0 Then Me.SelectionLength = 1
            ClearSelection()
            handled = True
        ElseIf isBS Then
            ClearBackspace()
            handled = True
        ElseIf isVertArrow Then
            ' Keys.Up is 38 and Keys.Down is 40, so 39 - key gives +1 for Up and -1 for Down.
            OneStep(39 - key)
            handled = True
        ElseIf MyBase.SelectionStart >= (m_MaskStartIndex + m_MaskLength) Then
            handled = True
        Else
            ' Space acts as "skip this position" over the separator, a prompt or a blank digit,
            ' and lands after the separator if it would land on it.
            If isSpace Then
                If MyBase.SelectionStart = m_SeparatorIndex OrElse Text.Chars(MyBase.SelectionStart) = m_PromptChar OrElse Text.Chars(MyBase.SelectionStart) = " "c Then
                    MyBase.SelectionStart += 1
                    If m_HasSeparator AndAlso MyBase.SelectionStart = m_SeparatorIndex Then MyBase.SelectionStart += 1
                    Me.SelectionLength = 0
                End If
            End If

            ' Typing the separator in the integer part ends that part. A number already entered is
            ' first shifted right over the unused integer digits, then SetText(1) puts the cursor
            ' just after the separator.
            If isSep AndAlso m_HasSeparator AndAlso MyBase.SelectionStart <= m_SeparatorIndex Then
                If m_Number.HasValue Then
                    ClearSelection()
                    PreDecimalRightShift()
                End If
                MyBase.SelectionStart = m_SeparatorIndex
                Me.SelectionLength = 0
                SetText(1)
            End If

            ' Signs are accepted only at or before the first mask position; every other unmatched
            ' key is swallowed below.
            If isNum OrElse (m_HasSign AndAlso MyBase.SelectionStart <= m_MaskStartIndex AndAlso (isMinus OrElse isPlus)) Then
                ProcessKeyDown(key)
            End If
            handled = True
        End If

        Return handled
    End Function

    ''' <summary>
    ''' Edits work on copies of the text and prompt flags, so a key whose result falls outside
    ''' MinValue..MaxValue returns False and leaves the number, text and flags unchanged.
    ''' </summary>
    Private Function ProcessKeyDown(KeyDown As Keys) As Boolean
        Dim txtChars() As Char = Text.ToCharArray()
        Dim promptCharIndex(0 To m_MaskLength - 1) As Boolean
        Array.Copy(m_PromptCharIndex, promptCharIndex, m_MaskLength)

        ' Markierung löschen
        If m_Number.HasValue Then
            ' The selected mask characters, except the separator, become prompts in the copy, so
            ' typing over a selection replaces it.
            For i As Integer = MyBase.SelectionStart To MyBase.SelectionStart + Me.SelectionLength - 1
                If i >= m_MaskStartIndex AndAlso i < m_MaskStartIndex + m_MaskLength AndAlso txtChars(i) <> CultureManager.DecimalSeparator Then
                    txtChars(i) = m_PromptChar
                    promptCharIndex(i - m_MaskStartIndex) = True
                End If
            Next
        End If

        Dim txt = New String(txtChars)
        Dim k As Char
        If m_SignDic.TryGetValue(KeyDown, k) Then
            ' Vorzeichen setzen
            If MyBase.SelectionStart < m_MaskStartIndex Then MyBase.SelectionStart = m_MaskStartIndex
            promptCharIndex(0) = False
            ' The new string starts at the mask start without alignment padding, so its index 0 is
            ' the sign position. The old sign character is dropped and the unit stays at the end
            ' for TextToDouble to strip.
            txt = CStr(k) & txt.Substring(m_MaskStartIndex + m_SignLength)

        ElseIf m_NumberDic.TryGetValue(KeyDown, k) Then
            ' Eingabe einer Ziffer
            If MyBase.SelectionStart < m_MaskStartIndex + m_SignLength Then
                MyBase.SelectionStart = m_MaskStartIndex + m_SignLength
            ElseIf m_HasSeparator AndAlso MyBase.SelectionStart = m_SeparatorIndex Then
                MyBase.SelectionStart += 1
            End If
            promptCharIndex(MyBase.SelectionStart - m_MaskStartIndex) = False
            txt = txt.Substring(m_MaskStartIndex, MyBase.SelectionStart - m_MaskStartIndex) & CStr(k) & txt.Substring(MyBase.SelectionStart + 1)

        Else
            Return False
        End If

        ' call bei jeder Eingabe => Negativ-Null vermeiden
        Dim value As Double = TextToDouble(txt)
        ' 0 = -0 is True, so negating turns it into negative zero; a "-" typed before any digit
        ' therefore survives and CreateText still shows it.
        If m_HasSign AndAlso value = 0 AndAlso txt.StartsWith(m_SignDic(Keys.OemMinus)) Then value = -value

        ' Eingabe linksverschieben, wenn Vorkommastellen nicht ausreichen und nächsthöhere Stelle noch frei
        Dim posCursor As Integer = MyBase.SelectionStart
        ' Moves an out-of-range entry one integer place to the right while the next integer digit
        ' is still a prompt. Example: MaxValue 9.99, empty left-aligned box, typing 5 gives
        ' "_5_,__" = 50. The loop turns it into 5, clears the flag of the ones digit and moves
        ' posCursor from 2 to 3, so the box shows "_ 5,__".
        While (value < m_MinValue OrElse value > m_MaxValue) AndAlso (posCursor < m_MaskStartIndex + m_SignLength + m_PreDecimalDigits - 1 AndAlso txt(posCursor - m_MaskStartIndex + 1) = m_PromptChar)
            Dim val = Math.Truncate(value)
            value = Math.Truncate(val / 10) + Math.Round(value - val, m_PostDecimalDigits)
            promptCharIndex(posCursor - m_MaskStartIndex + 1) = False
            posCursor += 1
        End While

        ' Still out of range after all possible shifts: the key is dropped with nothing committed.
        If value < m_MinValue OrElse value > m_MaxValue Then Return False

        MyBase.SelectionStart = posCursor
        m_Number = value
        RaiseEvent NumberChanged(Me, New EventArgs)

        Array.Copy(promptCharIndex, m_PromptCharIndex, m_MaskLength)

        ' Step 1 moves the cursor one position past the digit just typed, skipping the separator.
        SetText(1)

        Return True
    End Function

    ' Darstellung mit allen Einstellungen erzeugen
    Private Sub SetText(Optional SelectionStep As Integer = -1, Optional KeyDown As Boolean = True)
        ' Read before the Text assignment below resets the selection.
        Dim SelStartOrg As Integer = MyBase.SelectionStart

        Dim txt As String = CreateText()

        Dim hasPrompt As Boolean
        ' Only editing calls (KeyDown True) keep prompts. Property setters pass False and show the
        ' plain rendering, while m_PromptCharIndex keeps its flags.
        If KeyDown Then
            Dim txtChars() As Char = txt.ToCharArray()

            ' Prompt-Zeichen an die richtigen Stellen
            For k As Integer = 0 To m_MaskLength - 1
                If m_PromptCharIndex(k) Then
                    hasPrompt = True
                    txtChars(m_MaskStartIndex + k) = m_PromptChar
                End If
            Next
            txt = New String(txtChars)
            ' Once any prompt is visible the value is incomplete, so the zero marker "±" is shown
            ' as "+".
            If hasPrompt Then txt = txt.Replace("±"c, "+"c)
        End If

        ' Textzuweisung hebt die Markierung auf = SelectionStart = 0
        Text = txt

        If KeyDown Then
            ' Cursor korrigieren
            Dim pos = SelStartOrg + SelectionStep
            ' Cursor entsprechend des Users tun
            If SelectionStep > 0 AndAlso pos <= m_MaskLength + m_MaskStartIndex Then
                If m_HasSeparator AndAlso pos = m_SeparatorIndex Then pos += 1
                MyBase.SelectionStart = pos
            Else
                MyBase.SelectionStart = SelStartOrg
            End If
        Else
            ' The default step of -1 is unused here: non-editing updates select the whole mask
            ' instead of placing a cursor.
            If Me.Focused Then
                ' reaktiviert die Markierung kein OnGotFocus
                MyBase.Select(m_MaskStartIndex, m_MaskLength)
            End If
        End If
    End Sub

    ' Darstellung mit allen Einstellungen erzeugen
    Private Function CreateText() As String
        ' Builds the unpadded text "sign, digits, separator, fraction, unit" and lets AlignText
        ' add the padding. Example: 5.3 with defaults and unit "mm" gives "+ 5,30 mm", or " + 5,30
        ' mm" left-aligned.
        Dim s As String
        Dim num As Double
        Dim integerPart As Double
        Dim decimalPart As Integer
        If m_Number.HasValue Then
            ' Darstellung der Zahl mit allen Einstellungen
            num = Math.Abs(m_Number.Value) ' Vorzeichen weg - der String wird später angepasst
            integerPart = Math.Truncate(num)
            If integerPart < Math.Pow(10, m_PreDecimalDigits) Then
                ' Digits are padded with spaces, not zeros, unless ShowLeadingZeros is set.
                ' TextToDouble later reads these inner spaces as zeros.
                s = integerPart.ToString("0").PadLeft(m_PreDecimalDigits)
                If m_ShowLeadingZeros Then s = s.Replace(" "c, "0"c)
                If m_HasSeparator Then
                    ' CInt rounds the scaled fraction. For 5.3 the product is 29.999… and becomes
                    ' 30, so binary rounding error does not drop a digit.
                    decimalPart = CInt((num - integerPart) * Math.Pow(10, m_PostDecimalDigits))
                    s &= CultureManager.DecimalSeparator & decimalPart.ToString(New String("0"c, m_PostDecimalDigits))
                End If

                ' Vorzeichen und Wert der Zahl in Übereinstimmung bringen
                If m_HasSign Then
                    ' Negative zero is checked by bits, because -0.0 < 0 is False and it would
                    ' otherwise be shown as "±".
                    If m_Number.Value < 0 OrElse IsNegativeZero(m_Number) Then
                        s = "-" & s
                    ElseIf m_Number.Value > 0 Then
                        s = "+" & s
                    Else
                        s = "±" & s
                    End If
                End If
            Else ' für alle Text Einstellungen ungültig
                ' A magnitude that needs more integer digits than the mask has is shown as '#' and
                ' the number is cleared. That can happen after PreDecimalDigits is reduced.
                s = New String("#"c, m_PreDecimalDigits + m_SignLength)
                If m_HasSeparator Then s = s & CultureManager.DecimalSeparator & New String("#"c, m_PostDecimalDigits)
                m_Number = Nothing
                RaiseEvent NumberChanged(Me, New EventArgs)
            End If
        Else
            ' No number: blanks in every position, so the separator and unit still sit in their
            ' usual places.
            s = New String(" "c, m_PreDecimalDigits + m_SignLength)
            If m_HasSeparator Then s = s & CultureManager.DecimalSeparator & New String(" "c, m_PostDecimalDigits)
        End If

        ' Einheit und Leerzeichen hinzufügen
        If Not String.IsNullOrEmpty(m_UnitText) Then s = s & IIf(m_HasSpace, " ", String.Empty) & m_UnitText

        Return AlignText(s)
    End Function

    ''' <summary>
    ''' Trim runs before spaces become zeros: outer padding and the gap before the unit are dropped,
    ''' while blank digits inside the number count as 0. Example: "+_5,3_ mm" becomes "+_5,3_", then
    ''' "+05,30", which is 5.3.
    ''' </summary>
    Private Function TextToDouble(TextToConvert As String) As Double
        Dim res As Double

        ' für die Leertaste in den Nachk-Stellen
        If String.IsNullOrEmpty(m_UnitText) Then
            ' CDbl parses with the current culture; a string that does not parse throws.
            res = CDbl(TextToConvert.Replace("±"c, "+"c).Trim.Replace(m_PromptChar, "0"c).Replace(" "c, "0"c))
        Else
            res = CDbl(TextToConvert.Replace(m_UnitText, String.Empty).Replace("±"c, "+"c).Trim.Replace(m_PromptChar, "0"c).Replace(" "c, "0"c))
        End If

        Return res
    End Function

    ''' <summary>
    ''' Blanks the selected digit and sign positions into prompts and re-evaluates the number; it
    ''' does nothing without a selection.
    ''' </summary>
    Private Sub ClearSelection()
        If Me.SelectionLength = 0 Then Exit Sub

        Dim txtChars() As Char = Text.ToCharArray()
        Dim promptCharIndex(0 To m_MaskLength - 1) As Boolean
        Array.Copy(m_PromptCharIndex, promptCharIndex, m_MaskLength)
        Dim newSelectionStart As Integer = -1

        ' Markierung löschen
        For i As Integer = MyBase.SelectionStart To MyBase.SelectionStart + Me.SelectionLength - 1
            ' Only mask characters other than the separator are cleared; padding and unit inside
            ' the selection are left alone.
            If i >= m_MaskStartIndex AndAlso i < m_MaskStartIndex + m_MaskLength AndAlso txtChars(i) <> CultureManager.DecimalSeparator Then
                txtChars(i) = m_PromptChar
                promptCharIndex(i - m_MaskStartIndex) = True
                If newSelectionStart < 0 Then newSelectionStart = i
            End If
        Next

        Dim newValueStr = New String(txtChars, m_MaskStartIndex, m_MaskLength)

        ' If every sign and digit position (5 with the defaults) is now a prompt, the box becomes
        ' empty; otherwise the remaining digits, with prompts read as 0, form the new value.
        If newValueStr.Count(Function(c) c = m_PromptChar) <> m_SignLength + m_PreDecimalDigits + m_PostDecimalDigits Then
            ' Anzahl der PromptChar <> Anzahl aller Stellen 

            ' neuen Wert berechnen
            Dim newValueDbl = TextToDouble(newValueStr)

            ' mit MIN- und MAX-Wert abgleichen
            If newValueDbl < m_MinValue OrElse newValueDbl > m_MaxValue Then Exit Sub

            m_Number = newValueDbl
            RaiseEvent NumberChanged(Me, New EventArgs)

        Else
            m_Number = New Double?
            RaiseEvent NumberChanged(Me, New EventArgs)
        End If

        Array.Copy(promptCharIndex, m_PromptCharIndex, m_MaskLength)

        ' Assigned through the override with a non-empty string, so the number just set is kept
        ' and the prompts stay visible.
        Text = New String(txtChars)

        ' The cursor moves to the first cleared position, or stays put if no mask character was
        ' selected.
        If newSelectionStart < 0 Then newSelectionStart = MyBase.SelectionStart
        MyBase.SelectionStart = newSelectionStart
        Me.SelectionLength = 0
    End Sub

    Private Sub ClearBackspace()
        ' A cursor inside the unit is pulled back to the end of the mask first.
        If MyBase.SelectionStart > (m_MaskStartIndex + m_MaskLength) Then MyBase.SelectionStart = m_MaskStartIndex + m_MaskLength

        If Me.SelectionLength = 0 Then
            If MyBase.SelectionStart = 0 Then Exit Sub
            ' Just after the separator, Backspace steps over it and deletes the last integer
            ' digit. Example: defaults, left-aligned, cursor at 5 selects index 3.
            If m_HasSeparator AndAlso MyBase.SelectionStart = m_SeparatorIndex + 1 Then
                MyBase.SelectionStart -= 2
            Else
                MyBase.SelectionStart -= 1
            End If

            Me.SelectionLength = 1
        End If

        ClearSelection()
    End Sub

    Private Sub SetMaskParams()
        m_MaskStartIndex = 0
        m_SignLength = 0
        If m_HasSign Then m_SignLength = 1

        ' Sign, digits and separator; 1 + 2 + 2 + 1 = 6 with the defaults.
        m_MaskLength = m_SignLength + m_PreDecimalDigits + m_PostDecimalDigits
        If m_HasSeparator Then m_MaskLength += 1

        ' Counted from the unpadded start; moved one to the right below when a leading pad exists.
        m_SeparatorIndex = m_PreDecimalDigits + m_SignLength ' => Index Dezimaltrenner

        ' Index der Prompt-Char-Stellen
        ReDim m_PromptCharIndex(0 To m_MaskLength - 1)

        ' Position des Dezimaltrenners nach rechts verschieben, falls Text linksbündig
        ' Alle Positionen sind nun um 1 verschoben - wichtig für Anzeige, markierungsfreie Mausbedienung und validation
        If MyBase.TextAlign = HorizontalAlignment.Left Then
            ' Matches the leading space AlignText adds for left alignment.
            m_MaskStartIndex = 1
            m_SeparatorIndex += 1
        End If

        ' Rounded so that a count of 2 gives exactly 0.01, the step used by OneStep.
        m_SmallValue = Math.Round(1 / Math.Pow(10, m_PostDecimalDigits), m_PostDecimalDigits)
        m_MaxAbsoluteValue = Math.Pow(10, m_PreDecimalDigits) - m_SmallValue
    End Sub

    ''' <summary>
    ''' Pads one space on the side the text is aligned to, keeping the number off the border. Only
    ''' the left pad shifts mask indices, which SetMaskParams accounts for.
    ''' </summary>
    Private Function AlignText(Text As String) As String
        Select Case MyBase.TextAlign
            Case HorizontalAlignment.Left : Return " " & Text
            Case HorizontalAlignment.Right : Return Text & " "
            Case Else : Return Text
        End Select
    End Function

    ''' <summary>
    ''' Moves the number by m_SmallValue in the direction of the sign of Direction, staying within
    ''' MinValue..MaxValue and within what the digits can show. At a bound, or with a Direction of
    ''' 0, nothing is changed on a stored number.
    ''' </summary>
    Private Sub OneStep(Direction As Integer)
        Dim minVal = m_MinValue
        Dim maxVal = m_MaxValue

        ' The range is narrowed to ±m_MaxAbsoluteValue: the upper bound always, the lower bound
        ' only when the range spans both signs.
        If Math.Sign(minVal) <> Math.Sign(maxVal) AndAlso m_MinValue < -m_MaxAbsoluteValue Then minVal = -m_MaxAbsoluteValue
        If m_MaxValue > m_MaxAbsoluteValue Then maxVal = m_MaxAbsoluteValue

        ' irgendwo steigen/fallen aufsetzen
        If Not m_Number.HasValue Then
            ' <Nothing>   
            If Math.Sign(minVal) <> Math.Sign(maxVal) Then
                ' An empty box starts at 0 when the range includes both signs or starts at 0,
                ' otherwise at the lower bound.
                m_Number = 0
            Else
                m_Number = minVal
            End If

            ' um einen Schritt korrigieren
            m_Number -= m_SmallValue * Math.Sign(Direction)
        End If

        ' steigen ...
        If Direction > 0 AndAlso m_Number.Value < maxVal Then
            ' Rounded after each step so repeated additions of 0.01 do not collect binary error.
            m_Number = Math.Round(m_Number.Value + m_SmallValue, m_PostDecimalDigits)
            RaiseEvent NumberChanged(Me, New EventArgs)
            SetText(KeyDown:=False)

            ' Menüaufruf durch Markierung unterdrücken
            MyBase.Select(m_MaskStartIndex, m_MaskLength)

        ElseIf Direction < 0 AndAlso m_Number.Value > minVal Then
            m_Number = Math.Round(m_Number.Value - m_SmallValue, m_PostDecimalDigits)
            RaiseEvent NumberChanged(Me, New EventArgs)
            SetText(KeyDown:=False)

            ' Menüaufruf durch Markierung unterdrücken
            MyBase.Select(m_MaskStartIndex, m_MaskLength)
        End If
    End Sub

    ' IEEE754 unterscheidet zwischen positiv und negativ Null
    Private Shared ReadOnly NegativeZeroBits As Long = BitConverter.DoubleToInt64Bits(-0.0R)

    ''' <summary>
    ''' Compares raw bits, because -0.0 = 0.0 is True for Double comparison.
    ''' </summary>
    Private Shared Function IsNegativeZero(TestValue As Double?) As Boolean
        Return TestValue.HasValue AndAlso BitConverter.DoubleToInt64Bits(TestValue.Value) = NegativeZeroBits
    End Function

    ' Rechtsverschiebung der Zahl, wenn Vorkommastellen links frei
    Private Sub PreDecimalRightShift()
        If Not m_Number.HasValue Then Exit Sub

        ' Counts the integer positions still showing a trailing prompt and divides by that power
        ' of ten, trying the largest shift first. Example: integer digits "5_" with number 50: one
        ' trailing prompt gives 50 / 10 + fraction = 5.
        For i As Integer = m_PreDecimalDigits - Text.Substring(m_MaskStartIndex + m_SignLength, m_PreDecimalDigits).TrimEnd(m_PromptChar).Length To 1 Step -1
            Dim val = Fix(m_Number.Value)
            Dim dec = Math.Round(m_Number.Value - val, m_PostDecimalDigits)
            Dim res = val / Math.Pow(10, i) + dec
            ' A smaller shift is tried whenever the shifted value falls outside
            ' MinValue..MaxValue. If none fits, the number is kept as it is.
            If res >= m_MinValue AndAlso res <= m_MaxValue Then
                ' Negativ-Null vermeiden
                If m_HasSign AndAlso res = 0 AndAlso Text.Chars(m_MaskStartIndex) = m_SignDic(Keys.OemMinus) Then res = -res
                m_Number = res
                RaiseEvent NumberChanged(Me, New EventArgs)
                Exit For
            End If
        Next

        ' The integer part is now complete: its sign and digit positions stop showing prompts,
        ' whether or not a shift took place.
        For k As Integer = 0 To m_SignLength + m_PreDecimalDigits - 1
            m_PromptCharIndex(k) = False
        Next
    End Sub

End Class
