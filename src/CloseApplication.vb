''' <summary>
''' Closes other applications' top-level windows whose titles exactly match the command-line
''' arguments, then closes itself. On load, each non-empty argument triggers a walk from the
''' desktop's first child window through its siblings. Each window's title is read through
''' pGetWindowText and compared with the argument.
''' </summary>
Friend Class CloseApplication
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#End Region

#Region " Win32 API functions "
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hwnd As Integer) As Integer

    Const GW_HWNDNEXT As Short = 2
    Const GW_CHILD As Short = 5
    Const WM_CLOSE As Integer = &H10
#End Region

#Region " Main "

    Private Sub CloseApp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim hwnd As Integer, iParm As Integer
        Dim fOK As Boolean

        ' Starts at 1 because element 0 of GetCommandLineArgs is the program's own path.
        For iParm = 1 To Environment.GetCommandLineArgs.Length - 1

            If Environment.GetCommandLineArgs(iParm) <> "" Then

                fOK = False
                hwnd = GetWindow(GetDesktopWindow(), GW_CHILD)
                ' Ends after the first matching window or when GetWindow returns 0 past the last
                ' sibling, so at most one window closes per argument.
                Do While Not fOK
                    If pGetWindowText(hwnd) = Environment.GetCommandLineArgs(iParm) Then
                        SendMessage(hwnd, WM_CLOSE, 0, Nothing)
                        fOK = True
                    End If
                    hwnd = GetWindow(hwnd, GW_HWNDNEXT)
                    If hwnd = 0 Then
                        fOK = True
                    End If
                Loop

            End If

        Next

        ' Runs once every argument is processed, so the form never stays open.
        Me.Close()
    End Sub
#End Region

#Region " Sub procedures "
    Private Shared Function pGetWindowText(ByVal hwnd As Integer) As String
        Dim sTitle As String
        Dim iLen As Integer

        ' The +1 leaves room for the terminating null, so a 7-character title gets an 8-character
        ' buffer, and Left then drops the eighth.
        iLen = GetWindowTextLength(hwnd) + 1
        sTitle = Space(iLen)
        GetWindowText(hwnd, sTitle, iLen)
        pGetWindowText = Strings.Left(sTitle, Len(sTitle) - 1)

    End Function
#End Region

End Class
