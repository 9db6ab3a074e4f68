Namespace My

    ''' <summary>
    ''' Values shared across the program for its whole run; the start-up update check fills them
    ''' and OnFormClosing reads them.
    ''' </summary>
    Friend Module GlobalVariables
        ''' <summary>
        ''' Path of a newer installer; empty when no update was found.
        ''' </summary>
        Public UpdatePath As String = String.Empty
        Public UpdateDate As Date
    End Module

End Namespace
