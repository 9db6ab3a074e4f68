Imports System.Collections.ObjectModel
Imports System.Reflection

' Windows Forms objects are tied to one thread, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Makes the main form as the program does, reaches its private members, and types and clicks
''' as a user does.
''' </summary>
Friend Module FormHelpers

    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' Shows the main form, started with the given command line.
    ''' </summary>
    Function ShowMainForm(ParamArray CommandLine() As String) As ObteVexPolarForm
        SetProperty(MeltaBex.My.MyProject.Application, "InternalCommandLine", New ReadOnlyCollection(Of String)(CommandLine))
        Dim Form As New ObteVexPolarForm()
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    Function GetField(Of T)(Target As Object, Name As String) As T
        Return CType(Target.GetType().GetField(Name, Members).GetValue(Target), T)
    End Function

    Sub SetField(Target As Object, Name As String, Value As Object)
        Target.GetType().GetField(Name, Members).SetValue(Target, Value)
    End Sub

    Sub SetProperty(Target As Object, Name As String, Value As Object)
        Dim Prop = Target.GetType().GetProperty(Name, Members)
        Prop.SetValue(Target, Value)
    End Sub

    Function CallMethod(Target As Object, Name As String, ParamArray Args() As Object) As Object
        Return Target.GetType().GetMethod(Name, Members).Invoke(Target, Args)
    End Function

    ''' <summary>
    ''' The number box in grid cell (column, row) of the polar table.
    ''' </summary>
    Function Cell(Form As ObteVexPolarForm, Column As Integer, Row As Integer) As ccNumBox
        Return CType(Form.lpPolarData.GetControlFromPosition(Column, Row), ccNumBox)
    End Function

    ''' <summary>
    ''' Sends each key to the box as the message loop does.
    ''' </summary>
    Sub Press(Box As ccNumBox, ParamArray Keys() As Keys)
        For Each Key In Keys
            Dim Msg = Message.Create(Box.Handle, &H100, New IntPtr(Key), IntPtr.Zero)
            Box.PreProcessMessage(Msg)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Focuses a table cell, types the keys into it and presses Enter to move on.
    ''' </summary>
    Sub TypeIntoCell(Form As ObteVexPolarForm, Column As Integer, Row As Integer, ParamArray Keys() As Keys)
        Dim Box = Cell(Form, Column, Row)
        Box.Focus()
        Application.DoEvents()
        Press(Box, Keys)
        Press(Box, Windows.Forms.Keys.Enter)
    End Sub

    ''' <summary>
    ''' A distinct speed for every cell of a test file.
    ''' </summary>
    Function Speed(TwsIndex As Integer, TwaIndex As Integer, Optional Offset As Double = 0) As Double
        Return Math.Round(TwaIndex * 2 + TwsIndex / 10 + Offset, 1)
    End Function

    ''' <summary>
    ''' Writes a polar file in the program's format: a header with the flags, then one line per TWA.
    ''' </summary>
    Function PolarFile(Extension As String, Flags As String, Optional Offset As Double = 0, Optional Rows As Integer = 24) As String
        Dim FilePath = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & Extension)
        Dim Lines As New List(Of String) From {"TWA/TWS" & Flags & vbTab & String.Join(vbTab, AppConstants.TWS)}
        Lines.AddRange(Enumerable.Range(0, Rows).Select(Function(Twa) AppConstants.TWA(Twa) & vbTab & String.Join(vbTab, Enumerable.Range(0, 17).Select(Function(Tws) Speed(Tws, Twa, Offset).ToString("0.0", Globalization.CultureInfo.InvariantCulture)))))
        IO.File.WriteAllLines(FilePath, Lines)
        Return FilePath
    End Function

    Function PolarData(Form As ObteVexPolarForm) As Double(,)
        Return GetField(Of Double(,))(Form, "m_PolarData")
    End Function

    Function TempName() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName().Replace(".", ""))
    End Function

    ''' <summary>
    ''' A focused number box set up as the polar table sets its boxes up, with a text box after it.
    ''' </summary>
    Function FocusedBox(Number As Double?, Optional MaxValue As Double = 99.9) As ccNumBox
        Dim Form As New Form
        Dim Box As New ccNumBox With {.HasSign = False, .MaxValue = MaxValue, .MinValue = 0, .PostDecimalDigits = 1, .PreDecimalDigits = 2, .TextAlign = HorizontalAlignment.Center}
        Form.Controls.Add(Box)
        Form.Controls.Add(New TextBox With {.Top = 30})
        Box.Number = Number
        Form.Show()
        Box.Focus()
        Application.DoEvents()
        Return Box
    End Function

    Function AllControls(Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' Runs Action. Each modal dialog that it opens is answered in turn by the next of Answers.
    ''' Returns, for each dialog, the message that MsgBox showed in it, or its caption.
    ''' </summary>
    Function AnswerDialogs(Action As Action, ParamArray Answers() As Action(Of Form)) As List(Of String)
        Dim Seen As New List(Of String)
        Using Tick As New Timer With {.Interval = 100}
            AddHandler Tick.Tick, Sub()
                                      Dim Dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                      If Dialog Is Nothing OrElse Seen.Count >= Answers.Length Then Return
                                      Seen.Add(If(CStr(GetType(MsgBox).GetField("m_Text", Members).GetValue(Nothing)), Dialog.Text))
                                      Answers(Seen.Count - 1)(Dialog)
                                  End Sub
            Tick.Start()
            Action()
        End Using
        Return Seen
    End Function

    ''' <summary>
    ''' Answers a dialog with the button of that text; in a file dialog, first types the file name
    ''' and picks the file type.
    ''' </summary>
    Function Answer(ButtonText As String, Optional FileName As String = Nothing, Optional FileType As Integer = 0) As Action(Of Form)
        Return Sub(Dialog)
                   If FileName IsNot Nothing Then
                       Dim Boxes = AllControls(Dialog).OfType(Of ComboBox)()
                       Boxes.First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList).SelectedIndex = FileType
                       Boxes.First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                   End If
                   AllControls(Dialog).OfType(Of Button)().First(Function(b) b.Visible AndAlso b.Text.Replace("&", "") = ButtonText).PerformClick()
               End Sub
    End Function

End Module
