''' <summary>
''' Shows and hides a TabControl's pages by keeping every page present at construction with a
''' visibility flag. On each change, it rebuilds the control's page list from that saved list, so
''' pages return in their first order.
''' </summary>
Public Class TabPageManagerClass
    Private _tabPageInfos As TabPageInfo() = Nothing

    Private _tabControl As TabControl = Nothing

    Public Sub New(ByVal crl As TabControl)
        _tabControl = crl

        ReDim _tabPageInfos(_tabControl.TabPages.Count - 1)

        For i As Integer = 0 To _tabControl.TabPages.Count - 1
            _tabPageInfos(i) = New TabPageInfo(_tabControl.TabPages(i), True)
        Next
    End Sub

    Public Sub ChangeTabPageVisible(ByVal index As Integer, ByVal v As Boolean)

        ' Rebuilds only when the flag really changes; index is the page's position at
        ' construction, not its current tab position.
        If (Not _tabPageInfos(index).Visible = v) Then
            _tabPageInfos(index).Visible = v
            Me._tabControl.SuspendLayout()
            _tabControl.TabPages.Clear()

            ' For example, with pages A, B and C, hiding index 1 leaves A and C; showing it again
            ' restores A, B, C.
            For i As Integer = 0 To _tabPageInfos.Length - 1
                If (_tabPageInfos(i).Visible) Then
                    Me._tabControl.TabPages.Add(_tabPageInfos(i).TabPage)
                End If
            Next
            Me._tabControl.ResumeLayout()
        End If
    End Sub

    Private Class TabPageInfo
        Public TabPage As TabPage
        Public Visible As Boolean
        Public Sub New(ByVal page As TabPage, ByVal v As Boolean)
            TabPage = page
            Visible = v
        End Sub
    End Class
End Class
