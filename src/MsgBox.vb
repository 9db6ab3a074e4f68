''' <summary>
''' Shows a standard MessageBox centred over its parent window. Show stores the expected caption and
''' text, then installs a CBT hook on the current thread. HookProc watches window activations; when
''' a #32770 dialog with that caption and text appears, it centres the dialog and removes the hook.
''' Show calls Unhook again after the box closes, which covers the case where no window matched.
''' </summary>
Public NotInheritable Class MsgBox

    Private Shared m_HookProcDelegate As NativeMethods.WindowsHookProc
    Private Shared m_Hook As IntPtr
    Private Shared m_Caption As String
    Private Shared m_Text As String

    Public Shared Function Show(Text As String, Optional Caption As String = "", Optional Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional Icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult

        ' Kept in a shared field so the delegate is not garbage-collected while native code still
        ' calls it.
        m_HookProcDelegate = AddressOf HookProc
        m_Text = Text
        m_Caption = Caption
        m_Hook = NativeMethods.SetWindowsHookEx(5, m_HookProcDelegate, IntPtr.Zero, AppDomain.GetCurrentThreadId())   'WH_CBT

        Dim oRet = MessageBox.Show(Text, Caption, Buttons, Icon)

        ' Also reached after HookProc has already unhooked, when m_Hook is zero.
        Unhook()

        Return oRet

    End Function

    Private Shared Sub Unhook()

        NativeMethods.UnhookWindowsHookEx(m_Hook)
        m_HookProcDelegate = Nothing
        m_Hook = IntPtr.Zero
        m_Caption = Nothing
        m_Text = Nothing

    End Sub

    Private Shared Function HookProc(code As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr

        ' Copied first because Unhook clears m_Hook before CallNextHookEx runs.
        Dim hHook = m_Hook

        If code = 5 Then    'HCBT_ACTIVATE

            'Get some info about this window
            Dim ClassName = NativeMethods.GetClassName(wParam)
            If ClassName = "#32770" Then    'Only do this for message boxes

                Dim sCaption = NativeMethods.GetWindowCaption(wParam)
                Dim sMsg = NativeMethods.GetDialogBoxText(wParam, 65535)

                'Ensure this is the right dialog
                If sCaption = m_Caption AndAlso sMsg = m_Text Then
                    CenterWindowOnParent(wParam)
                    Unhook()
                End If
            End If
        End If

        Return NativeMethods.CallNextHookEx(hHook, code, wParam, lParam)

    End Function

    Private Shared Sub CenterWindowOnParent(hChildWnd As IntPtr)

        'Calculate center size of the window
        Dim RectChildIni As New NativeMethods.RECT
        NativeMethods.GetWindowRect(hChildWnd, RectChildIni)
        Dim wChild = RectChildIni.Right - RectChildIni.Left
        Dim hChild = RectChildIni.Bottom - RectChildIni.Top

        'Calculate center size of the parent
        Dim hMainWnd = NativeMethods.GetParent(hChildWnd)
        Dim RectMainIni As New NativeMethods.RECT
        NativeMethods.GetWindowRect(hMainWnd, RectMainIni)
        Dim wMain = RectMainIni.Right - RectMainIni.Left
        Dim hMain = RectMainIni.Bottom - RectMainIni.Top

        ' When the parent rectangle has zero width or height, the working area of the screen
        ' holding ObteVexPolarForm supplies that size, while the offset still comes from the
        ' parent's Left and Top.
        Dim Scr = Screen.FromControl(My.Forms.ObteVexPolarForm)
        If wMain = 0 Then wMain = Scr.WorkingArea.Width
        If hMain = 0 Then hMain = Scr.WorkingArea.Height

        'Calculate the new location
        Dim left = RectMainIni.Left + (CInt((wMain - wChild) / 2))
        Dim top = RectMainIni.Top + (CInt((hMain - hChild) / 2))

        'Move the window
        Dim flag As UInt32 = 21UI   'SWP_NOSIZE Or SWP_NOZORDER Or SWP_NOACTIVATE
        ' Width and height of 0 are ignored because of SWP_NOSIZE.
        NativeMethods.SetWindowPos(hChildWnd, IntPtr.Zero, left, top, 0, 0, flag)

    End Sub

End Class
