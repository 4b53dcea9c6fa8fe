Imports System.Text
Imports System.Windows.Forms

Module Module2

    '定数を定義するおまじない
    Private Const WM_GETTEXT As Integer = &HD
    Public index1 As UInteger
    Public got_txt, send_str As String
    Public iYear_val As Integer
    Public iYear_now_val As Integer
    Public kaisai_val As Integer
    ''' <summary>
    ''' GetAllWindows collects only the top-level window with this handle, so it must be set before
    ''' that call.
    ''' </summary>
    Public hWnd_top As Integer

    Private Delegate Function D_EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
    Private Delegate Function D_EnumChildWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer

    Dim lngRet1, lngRet2 As Long
    Dim ffp As Integer
    Dim ffp2 As Integer

    Private Declare Auto Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Private Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As D_EnumWindowsProc, ByVal lParam As Integer) As Integer
    Private Declare Function EnumChildWindows Lib "user32.dll" (ByVal hwndParent As Integer, ByVal lpEnumFunc As D_EnumChildWindowsProc, ByVal lParam As Integer) As Integer
    Private Declare Function GetClassName Lib "user32.dll" Alias "GetClassNameA" (ByVal hWnd As Integer, ByVal lpClassName As Byte(), ByVal nMaxCount As Integer) As Integer
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Byte()) As Integer
    Private Declare Function SendMessageStr Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As Long, ByVal MSG As Long, ByVal wParam As Long, ByVal lParam As String) As Integer
    Public Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    Private Declare Function GetDlgItem Lib "user32.dll" (ByVal hDlg As IntPtr, ByVal nIDDlgItem As IntPtr) As IntPtr
    ''' <summary>
    ''' A 1-based list with one entry per collected top-level window. Each entry is itself a
    ''' Collection of Object() {handle, class name, window text}: the window comes first, then its
    ''' children.
    ''' </summary>
    Private colWindows As New Collection

    ''' <summary>
    ''' Works in two passes: EnumWindows fills colWindows through EnumWindowsProc, then each entry
    ''' gets its children. On Error Resume Next lets any failure pass silently. When no window
    ''' equals hWnd_top, the loop runs zero times and an empty collection is returned.
    ''' </summary>
    Public Function GetAllWindows() As Collection
        On Error Resume Next
        ffp2 = 1
        colWindows = New Collection
        Dim i As Long 'Loop variable
        EnumWindows(AddressOf EnumWindowsProc, 0)
        For i = 1 To colWindows.Count
            '-------> !!!!! 注 !!!!! <---------
            ffp = i
            ' .Item(i).Item(1)(0) is the handle stored first in entry i.
            EnumChildWindows(colWindows.Item(i).Item(1)(0), AddressOf EnumChildWindowsProc, i)
            '------- !!!!!! 注 !!!!! !-------’
            '上の行が面白いところ。
            'このEnumChildWindows の lParam に
            '代入した値は、後で呼ばれる
            'EnumChildWindowsProc の中の lParam
            'に渡されてくるというわけだ。
        Next i
        GetAllWindows = colWindows
    End Function

    Private Function EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
        On Error Resume Next
        Dim lngRet As Long
        Dim lpClassName(255) As Byte
        Dim sClassName As String
        Dim lpWindowText(255) As Byte
        Dim sWindowText As String

        'この関数が呼び出される、ということは
        '「ウィンドウが見つかった」ということ。
        '従って、ここでWinodwのクラスと、
        'テキストを取り出して、コレクションに突っ込むのだ

        'トップレベルウィンドウ(デスクトップの直下にある
        'ウィンドウ)を取得
        If hWnd = hWnd_top Then '指定したウィンドウ内のコントロールを取得する場合、ここにウィンドウハンドルを入れる
            ' 255 leaves room in the 256-byte buffer (indices 0 to 255) for a terminating null;
            ' the same limit is used for WM_GETTEXT.
            lngRet = GetClassName(hWnd, lpClassName, 255)
            sClassName = StripNulls(lpClassName)

            lngRet = SendMessage(hWnd, WM_GETTEXT, 255, lpWindowText)
            sWindowText = StripNulls(lpWindowText)

            Dim colWindowInfo As New Collection
            colWindowInfo.Add(New Object() {hWnd, sClassName, sWindowText})
            colWindows.Add(colWindowInfo)
        End If
        ' Returning nonzero keeps EnumWindows going through every top-level window.
        EnumWindowsProc = 1
    End Function
    Private Function EnumChildWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
        On Error Resume Next
        Dim lngRet As Long
        Dim lpClassName(255) As Byte
        Dim sClassName As String
        Dim lpWindowText(255) As Byte
        Dim sWindowText As String

        'この関数が呼び出される、ということは
        '「ウィンドウの子ウィンドウが存在する」ということ。
        '上の EnumWindowsProc 関数で追加された
        '各トップレベルウィンドウに対し、
        '子ウィンドウ情報を付け加えていくのだ

        'クラス名とタイトル(キャプション)を取得する
        lngRet = GetClassName(hWnd, lpClassName, 255)
        sClassName = StripNulls(lpClassName)
        lngRet1 = lngRet
        lngRet = SendMessage(hWnd, WM_GETTEXT, 255, lpWindowText)
        sWindowText = StripNulls(lpWindowText)
        ' ffp2 counts child windows seen since GetAllWindows reset it to 1. lngRet1 and lngRet2
        ' keep the last GetClassName and WM_GETTEXT return values.
        ffp2 += 1
        lngRet2 = lngRet

        'コレクションに追加
        colWindows.Item(lParam).Add(New Object() {hWnd, sClassName, sWindowText})
        EnumChildWindowsProc = 1
    End Function
    ''' <summary>
    ''' Decodes the whole 256-byte buffer as Shift-JIS and keeps what comes before the first NUL, so
    ''' the bytes of "Edit" followed by zeros give "Edit".
    ''' </summary>
    Private Function StripNulls(bytOrg() As Byte) As String
        On Error Resume Next
        Dim Result As String
        Result = Encoding.GetEncoding("SHIFT-JIS").GetString(bytOrg)
        If InStr(Result, vbNullChar) > 0 Then
            Result = Left(Result, InStr(Result, vbNullChar) - 1)
        End If
        StripNulls = Result
    End Function

End Module
