' Holds one shared culture for the application and maps its decimal separator to the keyboard key
' that types it. It starts from My.Application.Culture. AssignThreadCulture replaces it and pushes
' it to the application and the calling thread, and the properties return whatever was last
' assigned.
Imports System.Globalization
Imports System.Threading

Public NotInheritable Class CultureManager
    Private Shared m_Culture As New CultureInfo(My.Application.Culture.ToString())

    Private Shared ReadOnly m_SeparatorDic As New Dictionary(Of Char, Keys) From {
        {"-"c, Keys.OemMinus},
        {"."c, Keys.OemPeriod},
        {"/"c, Keys.OemQuestion},
        {","c, Keys.OemComma},
        {":"c, Keys.Shift Or Keys.OemPeriod}
    }

    Public Shared ReadOnly Property ThreadCulture() As CultureInfo
        Get
            Return m_Culture
        End Get
    End Property

    Public Shared ReadOnly Property DecimalSeparator() As Char
        Get
            Return m_Culture.NumberFormat.NumberDecimalSeparator.First()
        End Get
    End Property

    Public Shared ReadOnly Property DecimalSeparatorKey() As Keys
        Get
            ' Throws KeyNotFoundException when the separator is not one of the five characters in
            ' m_SeparatorDic.
            Return m_SeparatorDic(m_Culture.NumberFormat.NumberDecimalSeparator.First())
        End Get
    End Property

    Public Shared Sub AssignThreadCulture(Optional ByVal BaseCulture As CultureInfo = Nothing)
        ' A missing or neutral culture falls back to the calling thread's UI culture.
        If BaseCulture Is Nothing OrElse BaseCulture.IsNeutralCulture Then BaseCulture = Thread.CurrentThread.CurrentUICulture
        m_Culture = New CultureInfo(BaseCulture.ToString())

        Application.CurrentCulture = m_Culture
        Thread.CurrentThread.CurrentCulture = m_Culture
        Thread.CurrentThread.CurrentUICulture = m_Culture
    End Sub
End Class
