''' <summary>
''' Builds the main window, checks its top-level menu captions and six-panel error status bar, then
''' confirms that closing it disposes the form.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithItsMenusAndStatusBarAndCloses()
        Dim main = NewMainForm(False)
        Dim names = main.Menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToArray()
        ' Assert.Equal compares the captions element by element, so their order matters as well as
        ' their text.
        Assert.Equal({"ファイル", "表示", "設定", "白黒表示", "DLL", "デバイス"}, names)
        Assert.True(main.statusBarError.Visible)
        Assert.Equal(6, main.statusBarError.Panels.Count)
        main.Close()
        Assert.True(main.IsDisposed)
    End Sub
End Class
