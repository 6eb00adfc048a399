' Stand-in for the viewer control of the DataDynamics ActiveReports 6 report engine, which no registry
' serves: the project's own code, written from what mFrmRptPrint calls.
Namespace DataDynamics.ActiveReports

    ''' <summary>Shows a document a page at a time, with its bookmarks as a tree beside it.</summary>
    Public Class Viewer
        Inherits UserControl

        Private ReadOnly mTree As New TreeView With {.Dock = DockStyle.Left, .Width = 260, .HideSelection = False}
        Private ReadOnly mPanel As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.DimGray}
        Private ReadOnly mPic As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize, .Location = New Point(8, 8)}
        Private ReadOnly mBar As New ToolStrip With {.Dock = DockStyle.Top}
        Private ReadOnly mLbl As New ToolStripLabel
        Private mDoc As Document.Document

        ''' <summary>The page shown, from 0.</summary>
        Public ReadOnly Property PageIndex As Integer

        Public Sub New()
            mPanel.Controls.Add(mPic)
            mBar.Items.Add("◀ 前頁", Nothing, Sub() subShow(PageIndex - 1))
            mBar.Items.Add(mLbl)
            mBar.Items.Add("次頁 ▶", Nothing, Sub() subShow(PageIndex + 1))
            ' The filling panel first, so that the docked tree and bar take their room before it.
            Controls.Add(mPanel)
            Controls.Add(mTree)
            Controls.Add(mBar)
            AddHandler mTree.AfterSelect, Sub(s, e) subShow(CInt(e.Node.Tag))
        End Sub

        Public Property Document As Document.Document
            Get
                Return mDoc
            End Get
            Set(value As Document.Document)
                mDoc = value
                mTree.Nodes.Clear()
                For Each b In value.Bookmarks
                    Dim col = mTree.Nodes
                    For Each strPart In b.Path.Split("\"c)
                        Dim node = col.Cast(Of TreeNode)().FirstOrDefault(Function(n) n.Text = strPart)
                        If node Is Nothing Then node = col.Add(strPart) : node.Tag = b.Page
                        col = node.Nodes
                    Next
                Next
                mTree.Visible = mTree.Nodes.Count > 0
                subShow(0)
            End Set
        End Property

        Private Sub subShow(intPage As Integer)
            If mDoc Is Nothing OrElse intPage < 0 OrElse intPage >= mDoc.Pages.Count Then Return
            _PageIndex = intPage
            Dim old = mPic.Image
            mPic.Image = mDoc.fncPageImage(intPage, 96)
            If old IsNot Nothing Then old.Dispose()
            mLbl.Text = (intPage + 1) & " / " & mDoc.Pages.Count
        End Sub
    End Class

End Namespace
