' An owner-drawn tree whose node labels may end in a numeric count such as " (12)". StartNodeEdit
' strips that count into the shared Count field before the label editor opens, and
' OnAfterLabelEdit reads Count back to put the suffix on the new or unchanged name. The DrawNode
' handler paints every visible node itself: the background, a hover outline, the node image (a
' faded variant when the node's Tag is on the matching clipboard list) and the text. For these
' trees the text is split around the count suffix, and children get expand/collapse glyphs that a
' mouse-down in the glyph strip toggles. StartBatchUpdate and EndBatchUpdate must be called as a
' pair.
Namespace WinPIM
Public Class CountedTreeView
    Inherits TreeView

    Const TVM_SETEXTENDEDSTYLE = 4396
    Const TVS_EX_DOUBLEBUFFER = 4

    ''' <summary>
    ''' Handles the one message this class sends, TVM_SETEXTENDEDSTYLE for TVS_EX_DOUBLEBUFFER, through
    ''' the control's own double buffering (user32 is not there under Mono).
    ''' </summary>
    Private Function SendMessageA(ByVal hWnd As IntPtr, ByVal m As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        If m = TVM_SETEXTENDEDSTYLE AndAlso (wParam.ToInt32() And TVS_EX_DOUBLEBUFFER) <> 0 Then
            DoubleBuffered = (lParam.ToInt32() And TVS_EX_DOUBLEBUFFER) <> 0
        End If
        Return IntPtr.Zero
    End Function

    Protected Overrides Sub OnHandleCreated(e As System.EventArgs)
        ' Runs before the base handler, so DoubleBuffered is already on when handle-created
        ' subscribers run.
        SendMessageA(Handle, TVM_SETEXTENDEDSTYLE, TVS_EX_DOUBLEBUFFER, TVS_EX_DOUBLEBUFFER)
        MyBase.OnHandleCreated(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_ERASEBKGND As Integer = &H14
        ' Drawing is all owner-drawn, so skipping the background erase stops the control being
        ' cleared before each repaint.
        If m.Msg = WM_ERASEBKGND Then
            Return 'Do nothing
        End If
        MyBase.WndProc(m)
    End Sub

    Public Sub New()
        Me.DrawMode = TreeViewDrawMode.OwnerDrawAll
        Me.ShowLines = False
    End Sub


    Public Sub StartBatchUpdate()
        BeginUpdate()
        ' While batching, nodes use stock drawing; EndBatchUpdate puts owner drawing back.
        DrawMode = TreeViewDrawMode.Normal
    End Sub

    Public Sub EndBatchUpdate()
        EndUpdate()
        DrawMode = TreeViewDrawMode.OwnerDrawAll
    End Sub


    Public Sub StartNodeEdit()
        LabelEdit = True
        ' Begin the renaming process.
        tvRemoveCount(SelectedNode)
        ' Assumes a node is selected; Count now holds that node's stripped number for
        ' OnAfterLabelEdit.
        SelectedNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Set only by tvRemoveCount and read only by OnAfterLabelEdit, so it refers to the node whose
    ''' edit was last started.
    ''' </summary>
    Dim Count As Integer

    Private Sub tvRemoveCount(ByVal tvNode As TreeNode)
        Dim t As String = tvNode.Text
        ' The last " (" is the count's, so a name may itself contain " (".
        Dim p As Int16 = t.LastIndexOf(" (")
        ' Reset first, so a label with no valid suffix leaves 0 and nothing is re-appended later.
        Count = 0
        If p > 0 Then
            If Strings.Right(t, 1) = ")" Then
                ' For "Inbox (12)", p = 5 and the slice is Substring(7, 10 - 5 - 3) = "12", so
                ' Count becomes 12 and the text becomes "Inbox". A suffix at index 0 is not
                ' stripped, and " (0)" is stripped but never restored because Count = 0.
                If IsNumeric(t.Substring(p + 2, t.Length - p - 3)) Then
                    Count = CInt(t.Substring(p + 2, t.Length - p - 3))
                    tvNode.Text = t.Substring(0, p)
                End If
            End If
        End If

    End Sub

    Protected Overrides Sub OnAfterLabelEdit(ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
        Dim Label As String
        Label = Trim(e.Label)
        ' A blank or whitespace-only entry keeps the stripped name, adds the count back, and still
        ' raises the event, but with an empty label.
        If Len(Label) = 0 Then
            e.CancelEdit = True
            If Not Count = 0 Then
                e.Node.Text = e.Node.Text & " (" & Count & ")"
            End If
            LabelEdit = False
            MyBase.OnAfterLabelEdit(New System.Windows.Forms.NodeLabelEditEventArgs(e.Node, ""))
            Exit Sub
        End If
        MyBase.OnAfterLabelEdit(e)
        If Not Count = 0 Then
            e.Node.Text = Label & " (" & Count & ")"
            ' The text is set here with the count appended, and the edit is cancelled so the tree
            ' does not then overwrite it with the bare typed label.
            e.CancelEdit = True
        End If
        LabelEdit = False
    End Sub

    Private Sub tvDrawNode(sender As Object, e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles MyClass.DrawNode
        ReDraw(e)
    End Sub

    Private Sub ReDraw(e As System.Windows.Forms.DrawTreeNodeEventArgs)
        If Not e.Node.IsVisible Then
            Exit Sub
        End If

        On Error Resume Next

        Dim X As Integer
        Dim SB As SolidBrush

        ' Selection is matched by Name, so every node sharing the selected node's Name is painted
        ' as selected.
        If (SelectedNode IsNot Nothing AndAlso SelectedNode.Name = e.Node.Name) Or e.Node.Checked = True Then
            ' Nodes named "T_" plus more characters are highlighted only when checked; selection
            ' alone leaves their own back colour.
            If e.Node.Name Like "T_*" And e.Node.Name.Length > 2 Then
                If e.Node.Checked Then
                    SB = New SolidBrush(My.Forms.frmMain.RibbonManager_0.Renderer.ColorTable.RibbonChunkTextArea2)
                Else
                    SB = New SolidBrush(e.Node.BackColor)
                End If
            ElseIf Me.Focused Then
                SB = New SolidBrush(My.Forms.frmMain.RibbonManager_0.Renderer.ColorTable.RibbonChunkTextArea2)
            Else
                SB = New SolidBrush(My.Forms.frmMain.RibbonManager_0.Renderer.ColorTable.ScrollButtonDisabledBackground)
            End If
        ElseIf e.Node.BackColor.ToArgb = 0 Then
            SB = New SolidBrush(MyBase.BackColor)
        Else
            SB = New SolidBrush(e.Node.BackColor)
        End If
        e.Graphics.FillRectangle(SB, e.Bounds)

        If e.State = TreeNodeStates.Hot Then
            e.Graphics.DrawRectangle(New Pen(My.Forms.frmMain.RibbonManager_0.Renderer.ColorTable.ButtonGroupEdge2), e.Bounds.X + 1, e.Bounds.Y, e.Bounds.Width - 3, e.Bounds.Height - 1)

        End If

        ' Draw the image for each node.
        If e.Node.ImageKey <> "" Then
            ' The faded image uses the "CUT_" key, which TVDrawImage builds on first use.
            If tvCutNodeIndex(e.Node) Then
                TVDrawImage(e.Graphics, "CUT_" & e.Node.ImageKey, e.Node.Bounds.X - 19, e.Node.Bounds.Y + 1)
            Else
                TVDrawImage(e.Graphics, e.Node.ImageKey, e.Node.Bounds.X - 19, e.Node.Bounds.Y + 1)
            End If
        End If

        If e.Node.ForeColor.ToArgb = 0 Then
            SB = New SolidBrush(MyBase.ForeColor)
        Else
            SB = New SolidBrush(e.Node.ForeColor)
        End If


        Dim S As String, S2 As String, S3 As String, br As SizeF

        ' The leading part comes from Class5.smethod_100. The rest of the text, from that part's
        ' length onward, is drawn in grey just past the measured width of the leading part.
        If (Name = "tvMail" Or Name = "tvSMS") And tvIsExtraNode(e.Node.Text) Then
            'Subject (e-mail)
            S = e.Node.Text
            S2 = Class5.smethod_100(S)
            With e.Graphics
                .DrawString(S2, Font, SB, e.Node.Bounds.X - 1, e.Node.Bounds.Y + 1)
                br = e.Graphics.MeasureString(S2, Font)
                X = br.Width
                S3 = Mid(e.Node.Text, S2.Length + 1)
                .DrawString(S3, Font, Brushes.Gray, e.Node.Bounds.X - 1 + X, e.Node.Bounds.Y + 1)
            End With
        ElseIf (Name = "tvInfo" Or Name = "tvTreeView") And tvIsExtraNode(e.Node.Text) Then
            'For Bold Caption Followed By Normal Text
            Dim bFont = New Font(Font.Name, Font.Size, FontStyle.Bold)
            S = e.Node.Text
            S2 = Class5.smethod_100(S)
            With e.Graphics
                .DrawString(S2, bFont, SB, e.Node.Bounds.X - 1, e.Node.Bounds.Y + 1)
                br = e.Graphics.MeasureString(S2, bFont)
                X = br.Width
                S3 = Mid(e.Node.Text, S2.Length + 1)
                .DrawString(S3, Font, Brushes.Blue, e.Node.Bounds.X - 1 + X, e.Node.Bounds.Y + 1)
            End With
        Else
            e.Graphics.DrawString(e.Node.Text, Font, SB, e.Node.Bounds.X - 1, e.Node.Bounds.Y + 1)
        End If

        SB.Dispose()

        ' Root nodes and childless nodes get no glyph. The glyph sits 19 px left of the label, or
        ' 38 px when a node image takes the first slot.
        If e.Node.Parent IsNot Nothing Then
            If e.Node.Nodes.Count = 0 Then
                Exit Sub
            End If

            If e.Node.ImageKey = "" Then
                X = e.Node.Bounds.X - 19
            Else
                X = e.Node.Bounds.X - 19 - 19
            End If
            If Not e.Node.IsExpanded Then
                TVDrawImage(e.Graphics, "COLLAPSED", X, e.Node.Bounds.Y + 1)
            Else
                TVDrawImage(e.Graphics, "EXPANDED", X, e.Node.Bounds.Y + 1)
            End If
        End If
    End Sub

    Private Function tvCutNodeIndex(ByVal tvNode As TreeNode) As Boolean
        Dim I As Integer
        Select Case Name
            Case "tvTreeView"
                I = 1
            Case "tvInfo"
                I = 4
        End Select
        If I Then
            If Class5.collection_0.Contains("Clipboard_" & I) Then
                Dim tvNI As Class5.FolderType_Info = DirectCast(Class5.collection_0("Clipboard_" & I), Class5.FolderType_Info)
                ' Cut state is decided by whether the node's Tag is in the folder info stored as
                ' "Clipboard_1" (tvTreeView) or "Clipboard_4" (tvInfo).
                If tvNI.collection_0.Contains(tvNode.Tag) Then Return True
            End If
        End If
        Return False
    End Function

    Private Function tvIsExtraNode(tvNodeText As String) As Boolean
        ' InStrRev is 1-based: for "Inbox (12)" X = 6, and Substring(7, 10 - 6 - 2) = "12" is the
        ' part tested as numeric.
        Dim X As Int16 = InStrRev(tvNodeText, " (")
        If X > 0 And Strings.Right(tvNodeText, 1) = ")" Then
            Dim S As String = tvNodeText.Substring(X + 1, tvNodeText.Length - X - 2)
            Return IsNumeric(S)
        Else
            Return False
        End If
    End Function

    Private Sub TVDrawImage(gfx As Graphics, imgKey As String, X As Integer, Y As Integer)
        ' TVDrawImage With Name="CUT_" makes transparent "BMP" icon to cut
        If Not ImageList.Images.ContainsKey(imgKey) Then
            ' The faded bitmap is built from the base key at most once and then cached in the
            ' ImageList under its "CUT_" key. Any other missing key is passed straight to the draw
            ' call.
            If imgKey Like "CUT_*" Then
                Dim bmp As Bitmap = CType(ImageList.Images(Mid(imgKey, 5)), Bitmap)
                Class5.BMPisTransparent(bmp, 196)
                ImageList.Images.Add(imgKey, bmp)
            End If
        End If
        gfx.DrawImageUnscaled(ImageList.Images(imgKey), X, Y)
    End Sub


    Private Sub tvMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyClass.MouseDown
        Dim tvNode As TreeNode = Me.HitTest(e.Location).Node
        If tvNode Is Nothing Then Exit Sub
        If tvNode.SelectedImageKey = "" Then
            If tvNode.Parent IsNot Nothing Then
                If tvNode.Nodes.Count = 0 Then Exit Sub

                Dim Left As Int32 = tvNode.Bounds.X - 19

                ' The hit strip runs from 19 px to 3 px left of the label, where ReDraw puts the
                ' glyph when the node has no image. Clicking it toggles the node.
                If e.X >= Left And e.X <= tvNode.Bounds.X - 3 Then
                    ' True treeview like behaviour for child or grandchild nodes
                    If tvNode.IsExpanded Then
                        tvNode.Collapse()
                    Else
                        tvNode.Expand()
                    End If
                    Exit Sub
                End If
            End If
        End If
    End Sub

End Class
End Namespace
