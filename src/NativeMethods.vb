Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' The user32 functions that MsgBox uses to find its dialog and centre it on the main window.
''' </summary>
Friend NotInheritable Class NativeMethods

    ''' <summary>
    ''' Signature of a hook callback. The delegate passed to SetWindowsHookEx must stay referenced
    ''' until the hook is removed, or the garbage collector can free it while Windows still calls
    ''' it.
    ''' </summary>
    Public Delegate Function WindowsHookProc(code As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Sequential layout keeps the four fields in Win32 RECT order. Right and Bottom are edges, not
    ''' sizes, so width is Right minus Left.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Returns the hook handle that CallNextHookEx and UnhookWindowsHookEx need; zero means the
    ''' hook was not set.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
    Public Shared Function SetWindowsHookEx(idHook As Integer, lpfn As WindowsHookProc, hMod As IntPtr, dwThreadId As Integer) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Public Shared Function UnhookWindowsHookEx(hhk As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    ''' <summary>
    ''' A hook callback hands each event on through this call, so other hooks on the thread still
    ''' see it.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Shared Function CallNextHookEx(hhk As IntPtr, nCode As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Fills the rectangle in screen coordinates, which SetWindowPos also expects for a top-level
    ''' window.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Shared Function GetWindowRect(hWnd As IntPtr, ByRef lpRect As RECT) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetParent(hWnd As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The flags in uFlags decide which of position, size and Z order are kept unchanged.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Shared Function SetWindowPos(hWnd As IntPtr, hWndInsertAfter As IntPtr, X As Integer, Y As Integer, cx As Integer, cy As Integer, uFlags As UInt32) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    ''' <summary>
    ''' The W entry point with Unicode marshalling fills the StringBuilder with UTF-16 text.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetClassNameW", CharSet:=CharSet.Unicode)>
    Private Shared Function NativeGetClassName(hWnd As IntPtr, lpClassName As StringBuilder, nMaxCount As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowTextLengthW", CharSet:=CharSet.Unicode)>
    Private Shared Function GetWindowTextLength(hWnd As IntPtr) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowTextW", CharSet:=CharSet.Unicode)>
    Private Shared Function GetWindowText(hWnd As IntPtr, lpString As StringBuilder, nMaxCount As Integer) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Shared Function GetDlgItem(hDlg As IntPtr, nIDDlgItem As Integer) As IntPtr
    End Function

    Public Shared Function GetClassName(hWnd As IntPtr) As String
        ' 256 characters is the longest class name Windows allows.
        Dim ClassName As New StringBuilder(256)
        ' The count that the call returns is not used; the result is the text written into the
        ' builder.
        NativeGetClassName(hWnd, ClassName, ClassName.Capacity)
        Return ClassName.ToString()
    End Function

    Public Shared Function GetWindowCaption(hWnd As IntPtr) As String
        ' One more than the text length, because nMaxCount counts the terminating null. A caption
        ' "Save" has length 4, so capacity 5; without the extra place the last letter would be cut
        ' off.
        Dim Caption As New StringBuilder(GetWindowTextLength(hWnd) + 1)
        GetWindowText(hWnd, Caption, Caption.Capacity)
        Return Caption.ToString()
    End Function

    ''' <summary>
    ''' Text of the dialog's item with the given id; 65535 is the static text of a message box.
    ''' </summary>
    Public Shared Function GetDialogBoxText(hWnd As IntPtr, itemId As Integer) As String
        ' Looks up the child window with that id first, then reads its text with the same
        ' length-then-text pair of calls.
        Return GetWindowCaption(GetDlgItem(hWnd, itemId))
    End Function

End Class
