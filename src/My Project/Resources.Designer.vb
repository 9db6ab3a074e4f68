Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the strings, the icon and the sound in Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("MeltaBex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ObteVexNew() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("ObteVexNew", Culture), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property WinBalloon() As Global.System.IO.Stream
            Get
                Return ResourceManager.GetStream("WinBalloon", Culture)
            End Get
        End Property

        Friend ReadOnly Property ToolTipTabPolarData() As String
            Get
                Return ResourceManager.GetString("ToolTipTabPolarData", Culture)
            End Get
        End Property

        Friend ReadOnly Property ToolTipTabPolarDiagram() As String
            Get
                Return ResourceManager.GetString("ToolTipTabPolarDiagram", Culture)
            End Get
        End Property

        Friend ReadOnly Property ToolTipTabInfo() As String
            Get
                Return ResourceManager.GetString("ToolTipTabInfo", Culture)
            End Get
        End Property

        Friend ReadOnly Property ToolTipOpen() As String
            Get
                Return ResourceManager.GetString("ToolTipOpen", Culture)
            End Get
        End Property

        Friend ReadOnly Property ToolTipSave() As String
            Get
                Return ResourceManager.GetString("ToolTipSave", Culture)
            End Get
        End Property

        Friend ReadOnly Property ToolTipPrint() As String
            Get
                Return ResourceManager.GetString("ToolTipPrint", Culture)
            End Get
        End Property

        Friend ReadOnly Property ToolTipKey() As String
            Get
                Return ResourceManager.GetString("ToolTipKey", Culture)
            End Get
        End Property

        Friend ReadOnly Property Enter() As String
            Get
                Return ResourceManager.GetString("Enter", Culture)
            End Get
        End Property

        Friend ReadOnly Property TWA() As String
            Get
                Return ResourceManager.GetString("TWA", Culture)
            End Get
        End Property

        Friend ReadOnly Property notsaved() As String
            Get
                Return ResourceManager.GetString("notsaved", Culture)
            End Get
        End Property

        Friend ReadOnly Property saved() As String
            Get
                Return ResourceManager.GetString("saved", Culture)
            End Get
        End Property

        Friend ReadOnly Property NewPolar() As String
            Get
                Return ResourceManager.GetString("NewPolar", Culture)
            End Get
        End Property

        Friend ReadOnly Property SaveError() As String
            Get
                Return ResourceManager.GetString("SaveError", Culture)
            End Get
        End Property

        Friend ReadOnly Property SaveSuccess() As String
            Get
                Return ResourceManager.GetString("SaveSuccess", Culture)
            End Get
        End Property

        Friend ReadOnly Property ReadError() As String
            Get
                Return ResourceManager.GetString("ReadError", Culture)
            End Get
        End Property

        Friend ReadOnly Property WriteError() As String
            Get
                Return ResourceManager.GetString("WriteError", Culture)
            End Get
        End Property

        Friend ReadOnly Property notavailable() As String
            Get
                Return ResourceManager.GetString("notavailable", Culture)
            End Get
        End Property

        Friend ReadOnly Property ObteVexFile() As String
            Get
                Return ResourceManager.GetString("ObteVexFile", Culture)
            End Get
        End Property

        Friend ReadOnly Property OpenFileDialog() As String
            Get
                Return ResourceManager.GetString("OpenFileDialog", Culture)
            End Get
        End Property

        Friend ReadOnly Property SaveFileDialog() As String
            Get
                Return ResourceManager.GetString("SaveFileDialog", Culture)
            End Get
        End Property

        Friend ReadOnly Property InfoUpdate() As String
            Get
                Return ResourceManager.GetString("InfoUpdate", Culture)
            End Get
        End Property

        Friend ReadOnly Property UpdateQuestion1() As String
            Get
                Return ResourceManager.GetString("UpdateQuestion1", Culture)
            End Get
        End Property

        Friend ReadOnly Property UpdateQuestion2() As String
            Get
                Return ResourceManager.GetString("UpdateQuestion2", Culture)
            End Get
        End Property

        Friend ReadOnly Property FrenchUI() As String
            Get
                Return ResourceManager.GetString("FrenchUI", Culture)
            End Get
        End Property

    End Module

End Namespace
