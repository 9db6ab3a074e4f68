Imports System.Globalization
Imports System.Threading

Public Class CultureTests

    <Fact>
    Sub ThreadCultureSetsTheSeparatorAndItsKeyOrFallsBackToTheUICulture()
        ' The thread's cultures are saved so the Finally block can restore them for the tests that
        ' run after this one on the same thread.
        Dim Original = CultureManager.ThreadCulture
        Dim UICulture = Thread.CurrentThread.CurrentUICulture
        Try
            CultureManager.AssignThreadCulture(New CultureInfo("fr-FR"))
            ' One call sets the application, thread and UI culture alike.
            Assert.Equal({"fr-FR", "fr-FR", "fr-FR"}, {Application.CurrentCulture.Name, Thread.CurrentThread.CurrentCulture.Name, Thread.CurrentThread.CurrentUICulture.Name})
            Assert.Equal(","c, CultureManager.DecimalSeparator)
            Assert.Equal(Keys.OemComma, CultureManager.DecimalSeparatorKey)
            Dim Box = FocusedBox(Nothing)
            Using Form = Box.FindForm()
                ' In fr-FR the comma key is the separator, so 5, comma, 2 gives 5.2, shown as
                ' "5,2".
                Press(Box, Keys.D5, Keys.OemComma, Keys.D2)
                Assert.Equal(5.2, Box.Number.Value, 5)
                Assert.Equal("5,2", Box.Text.Trim())
            End Using

            CultureManager.AssignThreadCulture(New CultureInfo("en-GB"))
            Assert.Equal(Keys.OemPeriod, CultureManager.DecimalSeparatorKey)

            ' The UI culture is set before the call because the neutral culture "fr" is not taken,
            ' and the thread culture falls back to this de-DE.
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
            CultureManager.AssignThreadCulture(New CultureInfo("fr"))
            Assert.Equal("de-DE", CultureManager.ThreadCulture.Name)
        Finally
            CultureManager.AssignThreadCulture(Original)
            Thread.CurrentThread.CurrentUICulture = UICulture
        End Try
    End Sub

End Class
