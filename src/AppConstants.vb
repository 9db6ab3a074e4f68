''' <summary>
''' Fixed axes of the polar table and the factors that the two extrapolations apply.
''' </summary>
Public NotInheritable Class AppConstants

    ''' <summary>
    ''' True wind speeds in knots; index 11 is 35 kn, indices 12 to 16 are derived by the TWS
    ''' extrapolation.
    ''' </summary>
    Public Shared ReadOnly TWS() As Integer = {0, 4, 6, 8, 10, 12, 14, 16, 20, 25, 30, 35, 40, 45, 50, 55, 60}

    ''' <summary>
    ''' True wind angles in degrees; index 6 is 50°, indices 1 to 5 are derived by the TWA
    ''' extrapolation.
    ''' </summary>
    Public Shared ReadOnly TWA() As Integer = {0, 25, 30, 35, 40, 45, 50, 55, 60, 70, 75, 80, 90, 100, 110, 120, 130, 135, 140, 150, 160, 165, 170, 180}

    ''' <summary>
    ''' Percentage of the 50° speed for TWA indices 1 to 5.
    ''' </summary>
    Public Shared ReadOnly ExtraTWA() As Double = {45, 60, 73, 84, 93}

    ''' <summary>
    ''' Percentage of the 35 kn speed for TWS indices 12 to 16 (first index) at TWA indices 1 to 23
    ''' (second index).
    ''' </summary>
    Public Shared ReadOnly ExtraTWS(,) As Double = {
        {99, 99, 99, 99, 99, 99, 99, 99, 100, 100, 100, 101, 101, 102, 102, 102, 103, 103, 103, 104, 104, 104, 104},
        {97, 97, 97, 97, 97, 97, 98, 98, 99, 99, 99, 100, 101, 102, 102, 103, 104, 104, 105, 106, 106, 106, 106},
        {94, 94, 94, 94, 94, 95, 96, 96, 97, 97, 98, 99, 100, 101, 102, 103, 104, 104, 105, 106, 107, 107, 107},
        {90, 90, 90, 90, 91, 92, 93, 93, 94, 95, 96, 97, 98, 99, 100, 101, 102, 103, 104, 105, 106, 106, 106},
        {85, 85, 85, 85, 86, 87, 88, 89, 90, 91, 92, 93, 95, 96, 97, 98, 99, 100, 101, 102, 103, 103, 103}
    }

    ''' <summary>
    ''' One curve colour per TWS.
    ''' </summary>
    Public Shared ReadOnly AppColorScheme() As Color = {
        Color.Blue, Color.Red, Color.Green, Color.DarkOrange, Color.Purple, Color.Teal, Color.Brown, Color.Magenta, Color.Olive,
        Color.Navy, Color.Crimson, Color.DarkGreen, Color.Goldenrod, Color.DarkViolet, Color.SteelBlue, Color.Sienna, Color.Black
    }

End Class
