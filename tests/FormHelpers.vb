Imports System.Reflection

' Windows Forms objects are tied to one thread, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Makes the main form as the program does and reaches its private fields and methods.
''' </summary>
Friend Module FormHelpers

    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Function ShowMainForm() As ObteVexPolarForm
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

    Function CallMethod(Target As Object, Name As String, ParamArray Args() As Object) As Object
        Return Target.GetType().GetMethod(Name, Members).Invoke(Target, Args)
    End Function

    ''' <summary>
    ''' The number box in grid cell (column, row) of the polar table.
    ''' </summary>
    Function Cell(Form As ObteVexPolarForm, Column As Integer, Row As Integer) As ccNumBox
        Return CType(Form.lpPolarData.GetControlFromPosition(Column, Row), ccNumBox)
    End Function

End Module
