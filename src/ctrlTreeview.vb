' Shows one base's documents as a four-level tree (base title, categories, documents, one
' description under each document), built from a DataTable, and turns user actions into events for
' the host. The host calls InitializeTreeview first and then LoadTreeview with the table, the base
' list and the last base name. Choosing a base in cboBase, refreshing or adding files raises
' _DataLoadTreeview or a related event, so the host can reload. Each node's Tag names its level,
' and a document node's Name holds its record key; SelectedRecordKeyID and SelectedRecordCategory
' read these back for menus, drag moves and clipboard imports. Expanded-node text and node colors
' persist through UserPrefSave and UserPrefRead between loads.
Imports System.IO
Friend Class ctrlTreeview

    ''' <summary>
    ''' Preference section for node colors and the doc-type color flag. Expansion state is stored
    ''' under the current base name instead of this key.
    ''' </summary>
    Private _sectionKey As String = "TreeviewControl"
    ''' <summary>
    ''' Last node picked by a right-click or placed by a completed drop. The key and category
    ''' lookups read TreeView1.SelectedNode, not this field.
    ''' </summary>
    Private _selectedNode As TreeNode = Nothing
    ''' <summary>
    ''' False while the tree is being rebuilt (AddBaseNode, base switch, refresh). It becomes True
    ''' once LoadTreeview finishes, even when no base is chosen and the tree stays empty.
    ''' </summary>
    Private _isLoaded As Boolean = False

    Private _colorBase As Color = Color.Black
    Private _colorCategory As Color = Color.DimGray
    Private _colorDocName As Color = Color.DarkBlue
    Private _colorDesc As Color = Color.Purple
    ''' <summary>
    ''' Starts as True, but ReadNodeColorSettings replaces it with the stored flag. Any stored value
    ''' other than "1" turns type colors off.
    ''' </summary>
    Private _colorEnableDocColors As Boolean = True
    Private _colorShowDocColorOption As Boolean = False
    ''' <summary>
    ''' Fixed colors for Word, Excel and PDF documents. They apply only while _colorEnableDocColors
    ''' is True and are neither user-editable nor saved.
    ''' </summary>
    Private _colorExcel As Color = Color.Green
    Private _colorPDF As Color = Color.Red
    Private _colorWord As Color = Color.Blue

    ''' <summary>
    ''' Column whose value becomes each document node's Name, which SelectedRecordKeyID later
    ''' returns as the record key.
    ''' </summary>
    Private _keyField As String = FLD_KEYID
    Private _treeTitle As String = ""
    ''' <summary>
    ''' Column names that map table columns onto tree levels: level 1 gives categories, level 2
    ''' document names and level 3 descriptions. The host sets them through the write-only
    ''' properties before calling LoadTreeview.
    ''' </summary>
    Private _fldBaseNode As String = ""
    Private _fldLevel1 As String = ""
    Private _fldLevel2 As String = ""
    Private _docTypeFld As String = ""
    Private _docPathFld As String = ""
    Private _fldLevel3 As String = ""
    ''' <summary>
    ''' LoadTreeview replaces this with a sorted copy of the table it is given.
    ''' </summary>
    Private _dtTbl As DataTable = Nothing

    ''' <summary>
    ''' Tag strings that mark each node's level. The click, drag, lookup and recolor code all switch
    ''' on these values, so changing one string changes how every one of them classifies nodes.
    ''' </summary>
    Private _tagBase As String = "base"
    Private _tagCat As String = "cat"
    Private _tagDoc As String = "doc"
    Private _tagDesc As String = "desc"

    ''' <summary>
    ''' Set by btnCollapse and cleared by btnExpand. The first Expand click after a Collapse
    ''' therefore opens only the categories, and the next click opens everything.
    ''' </summary>
    Private _categoriesExpanded As Boolean = False
    Private _showOutlook As Boolean = False

#Region " Events "
    ''' <summary>
    ''' Menu and drag actions report what the user asked for through these events. They pass the
    ''' record key (a document node's Name), the base name from cboBase, or a category's text.
    ''' </summary>
    Friend Event _DataLoadTreeview(ByVal selectedBaseName As String, ByVal loadBaseList As Boolean)
    ''' <summary>
    ''' For base items, recordKeyID carries the base name rather than a key. An empty value together
    ''' with isBaseItem True asks for a new base.
    ''' </summary>
    Friend Event _DataAddEditRecord(ByVal recordKeyID As String, ByVal removeDocument As Boolean, ByVal isBaseItem As Boolean)
    Friend Event _DataCopyBaseRecord(ByVal recordKeyID As String)
    Friend Event _DataCopyRecord(ByVal recordKeyID As String)
    Friend Event _DataEditCategory(ByVal selectedBaseName As String, ByVal currentCategory As String)
    Friend Event _DataEditDescription(ByVal recordKeyID As String)
    Friend Event _DocumentOpen(ByVal recordKeyID As String, ByVal emailDocument As Boolean, ByVal addToMailbox As Boolean, ByVal openFolderLocation As Boolean)
    ''' <summary>
    ''' targetCategory is the text of the category the document was dropped into.
    ''' </summary>
    Friend Event _DocumentMoved(ByVal recordKeyID As String, ByVal targetCategory As String)
    Friend Event _DocumentsAddMultiple(ByVal fileList As List(Of String), ByVal selectedBaseName As String, ByVal selectedCategory As String)
    Friend Event _OutlookAddMessages(ByVal selectedBaseName As String)
    Friend Event _OutlookMessageOpen(ByVal recordKeyID As String)
    Friend Event _RecategorizeFiles(ByVal selectedBaseName As String, ByVal selectedCategory As String)
#End Region

#Region " Control Properties "
    Friend ReadOnly Property IsLoaded() As Boolean
        Get
            Return _isLoaded
        End Get
    End Property

    Friend WriteOnly Property BaseNodeField() As String
        Set(ByVal value As String)
            _fldBaseNode = value
        End Set
    End Property

    Friend WriteOnly Property Level1Field() As String
        Set(ByVal value As String)
            _fldLevel1 = value
        End Set
    End Property

    Friend WriteOnly Property Level2Field() As String
        Set(ByVal value As String)
            _fldLevel2 = value
        End Set
    End Property

    Friend WriteOnly Property Level3Field() As String
        Set(ByVal value As String)
            _fldLevel3 = value
        End Set
    End Property

    Friend WriteOnly Property DocumentTypeField() As String
        Set(ByVal value As String)
            _docTypeFld = value
        End Set
    End Property

    Friend WriteOnly Property DocumentPathField() As String
        Set(ByVal value As String)
            _docPathFld = value
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides the doc-color menu item and its separator as soon as the value is set.
    ''' </summary>
    Friend WriteOnly Property ColorShowDocColorOption() As Boolean
        Set(ByVal value As Boolean)
            _colorShowDocColorOption = value
            miDocColors.Visible = _colorShowDocColorOption
            sepDocColors.Visible = _colorShowDocColorOption
        End Set
    End Property
#End Region

#Region " Initialization "
    ''' <summary>
    ''' Must run before LoadTreeview so that saved colors are read before nodes are painted. If any
    ''' step throws, it shows the error and returns False.
    ''' </summary>
    Friend Function InitializeTreeview() As Boolean
        Dim wasInit As Boolean = False
        Try
            Me.TreeView1.AllowDrop = True
            Me.TreeView1.CheckBoxes = False
            ClearTreeviewNodes()
            ReadNodeColorSettings()
            Me.lblDrop.Text = "Drop Files Here"
            Me.lblDrop.AllowDrop = True
            wasInit = True
        Catch ex As Exception
            ShowErrorMessage(ex)
            wasInit = False
        End Try
        Return wasInit
    End Function

    ''' <summary>
    ''' Collects the text of every expanded node in the top three levels (root, categories,
    ''' documents) and saves it under the current base name, joined with '|'. Description nodes have
    ''' no children, so a fourth level is not needed. Callers run this before cboBase changes and
    ''' before files are added, so the reload that follows can restore the same layout. Any error is
    ''' ignored.
    ''' </summary>
    Private Sub NodeStatusSettingsSave()
        Dim expandedNodes As String = ""
        Dim nodeKey As String = cboBase.Text
        Dim workList As New List(Of String)
        Dim nNode1 As TreeNode = Nothing
        Dim nNode2 As TreeNode = Nothing
        Dim nNode3 As TreeNode = Nothing

        Try
            ' With no base chosen there is no preference key, so nothing is saved.
            If (nodeKey.Length > 0) Then
                With Me.TreeView1
                    For Each nNode1 In .Nodes
                        If nNode1.IsExpanded Then
                            workList.Add(nNode1.Text)
                        End If

                        For Each nNode2 In nNode1.Nodes
                            If nNode2.IsExpanded Then
                                workList.Add(nNode2.Text)
                            End If

                            For Each nNode3 In nNode2.Nodes
                                If nNode3.IsExpanded Then
                                    workList.Add(nNode3.Text)
                                End If
                            Next nNode3
                        Next nNode2
                    Next nNode1
                End With

                ' Example: an expanded root titled 'Projects' and a category 'Invoices' save as
                ' the padded root text, then '|', then 'Invoices'. The padding matches on reload
                ' because AddBaseNode pads the title the same way.
                expandedNodes = Join(workList.ToArray, "|")
                UserPrefSave(nodeKey, "NodesExpanded", expandedNodes, False)
            End If
        Catch ex As Exception
            'Do Nothing
        Finally
            workList = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the nodes saved by NodeStatusSettingsSave for the current base, matching each node's
    ''' exact text against the saved list. Two nodes with the same text therefore both expand. A
    ''' document whose text has changed, for example by gaining the 'FILE NOT FOUND: ' prefix, stays
    ''' collapsed. Node text that contains '|' is split apart on reading and does not match.
    ''' </summary>
    Private Sub NodeStatusSettingsApply()
        Dim thisKey As String = cboBase.Text
        Dim expandedNodes As String = ""
        Dim nodeAry() As String = Nothing
        Dim nNode1 As TreeNode = Nothing
        Dim nNode2 As TreeNode = Nothing
        Dim nNode3 As TreeNode = Nothing

        Try
            If (thisKey.Length > 0) Then
                expandedNodes = UserPrefRead(thisKey, "NodesExpanded", False)
                With Me.TreeView1
                    ' With no saved state for this base, the whole tree is opened.
                    If expandedNodes.Length > 0 Then
                        nodeAry = expandedNodes.Split("|"c)
                        For Each nNode1 In .Nodes
                            If nodeAry.Contains(nNode1.Text) Then
                                nNode1.Expand()
                            End If

                            For Each nNode2 In nNode1.Nodes
                                If nodeAry.Contains(nNode2.Text) Then
                                    nNode2.Expand()
                                End If

                                For Each nNode3 In nNode2.Nodes
                                    If nodeAry.Contains(nNode3.Text) Then
                                        nNode3.Expand()
                                    End If
                                Next
                            Next
                        Next
                    Else
                        .ExpandAll()
                    End If
                End With
            End If
        Catch ex As Exception
            'Do Nothing
        Finally
            nodeAry = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the Outlook-related menu items. The flag is kept because NodeMouseClick
    ''' resets the visibility of these items on every right-click.
    ''' </summary>
    Friend Sub SetOutlookControls(ByVal showOutlookControls As Boolean)
        _showOutlook = showOutlookControls

        miN1EmailDoc.Visible = _showOutlook
        miAddOutlookMsg.Visible = _showOutlook
        miN1Mailbox.Visible = _showOutlook
        sepFile2.Visible = _showOutlook
    End Sub

    Friend Sub ClearTreeviewNodes()
        On Error Resume Next
        With Me.TreeView1
            .Nodes.Clear()
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Creates the single root node. Its Name is the base-node field, so LoadTreeview can find it
    ''' with Nodes.Item(_fldBaseNode), and UpdateTreeNodeColors treats it as Nodes(0). The title
    ''' gets 30 trailing spaces, which the saved expansion text also contains.
    ''' </summary>
    Private Sub AddBaseNode()
        On Error Resume Next
        Const BASE_NODE As Byte = 0
        Dim tempNode As New TreeNode
        With tempNode
            ' The root is one point larger and bold, which sets it apart from the bold category
            ' nodes.
            .NodeFont = New Font(Me.Font.Name, Me.Font.Size + 1, FontStyle.Bold)
            .ForeColor = _colorBase
            .ToolTipText = ""
            .Text = _treeTitle & Space(30)
            .Tag = _tagBase
            .Name = _fldBaseNode
        End With
        Me.TreeView1.Nodes.Add(tempNode)
        Me.TreeView1.Nodes(BASE_NODE).Expand()
        ' Marks the tree as mid-load. LoadTreeview sets the flag back to True when it finishes.
        _isLoaded = False
    End Sub

    ''' <summary>
    ''' Runs while cboBase still shows the base being left, so expansion is saved under that base's
    ''' name.
    ''' </summary>
    Private Sub cboBase_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cboBase.DropDown
        On Error Resume Next
        NodeStatusSettingsSave()
    End Sub

    ''' <summary>
    ''' The control does not rebuild the tree here. Rebuilding is left to the handlers of
    ''' _DataLoadTreeview, which receive the newly chosen base and False for reloading the base
    ''' list.
    ''' </summary>
    Private Sub cboBase_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles cboBase.DropDownClosed
        On Error Resume Next
        _isLoaded = False
        RaiseEvent _DataLoadTreeview(Me.cboBase.Text, False)
    End Sub

    ''' <summary>
    ''' Rebuilds cboBase and the tree. It refills cboBase with a blank entry plus each distinct,
    ''' non-empty base name, and selects lastBaseName if it is listed. If a base is then shown, it
    ''' adds the root and sorts the table by level 1 and then level 2. It adds one category per
    ''' distinct level-1 value and, under each category, one document node with one description
    ''' child for each matching row. Saved expansion is applied last, and lblCount shows how many
    ''' documents were added.
    ''' </summary>
    Friend Sub LoadTreeview(ByRef thisTbl As DataTable, ByVal baseList As List(Of String), ByVal lastBaseName As String, ByVal lastDocName As String)
        Dim nBase As TreeNode = Nothing
        Dim nCat As TreeNode = Nothing
        Dim nDoc As TreeNode = Nothing
        Dim nDesc As TreeNode = Nothing
        Dim sortStr As String = ""
        Dim docCount As Integer = 0
        Dim maxTextLen As Integer = 0
        Dim e As Integer = 0
        Dim d As Integer = 0

        Try
            _dtTbl = thisTbl

            With cboBase
                .Items.Clear()
                .Sorted = True
                ' With Sorted True the blank item sorts first. Picking it clears the title, so no
                ' root or data nodes are built.
                .Items.Add("")
                If baseList IsNot Nothing Then
                    For e = 0 To baseList.Count - 1
                        Dim nextBase As String = baseList(e)
                        If nextBase.Length > 0 Then
                            If Not .Items.Contains(nextBase) Then
                                .Items.Add(nextBase)
                            End If
                        End If
                    Next
                End If
                ' If lastBaseName is not in the list, the title comes from whatever text cboBase
                ' still shows.
                If .Items.Contains(lastBaseName) Then
                    .Text = lastBaseName
                End If
            End With

            With Me.TreeView1
                ' Every call clears the tree, so all nodes are rebuilt from _dtTbl.
                .Nodes.Clear()
                .SuspendLayout()
                .ShowNodeToolTips = True
                _treeTitle = Me.cboBase.Text

                If _treeTitle.Length > 0 Then
                    AddBaseNode()
                    maxTextLen = CalculateMaxWidthText()

                    ' Example: level fields 'Category' and 'DocName' give 'Category ASC, DocName
                    ' ASC'. The same string sorts the view and orders each category's Select
                    ' result.
                    If _fldLevel1.Length > 0 Then sortStr = _fldLevel1 & " ASC"
                    If _fldLevel2.Length > 0 Then sortStr &= ", " & _fldLevel2 & " ASC"

                    If _dtTbl IsNot Nothing Then
                        If _dtTbl.Rows.Count > 0 Then
                            nBase = .Nodes.Item(_fldBaseNode)
                            If nBase IsNot Nothing Then
                                With _dtTbl.DefaultView
                                    .Sort = sortStr
                                    ' _dtTbl is replaced by the sorted copy, so the distinct list
                                    ' below comes out in category order.
                                    _dtTbl = .ToTable
                                End With
                                ' ToTable with distinct True returns one row per level-1 value,
                                ' which gives one category node each.
                                Dim distTbl As DataTable = _dtTbl.DefaultView.ToTable(True, {_fldLevel1})
                                If distTbl IsNot Nothing Then
                                    For e = 0 To distTbl.Rows.Count - 1
                                        Dim cText As String = distTbl.Rows(e).Item(_fldLevel1).ToString

                                        nCat = nBase.Nodes.Add(cText)
                                        With nCat
                                            .NodeFont = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold)
                                            .ForeColor = _colorCategory
                                            .ToolTipText = ""
                                            .Text = cText
                                            .Tag = _tagCat
                                            ' Spaces in the Name become underscores, so 'Tax
                                            ' Returns' gets the Name 'Tax_Returns'. Category
                                            ' lookups elsewhere in this class use Text, not Name.
                                            .Name = cText.Replace(" ", "_")
                                        End With

                                        ' Single quotes are doubled for the filter expression. A
                                        ' category O'Neil becomes the filter Category = 'O''Neil'.
                                        Dim foundRows() As DataRow = _dtTbl.Select(_fldLevel1 & " = '" & cText.Replace("'", "''") & "'", sortStr)
                                        If foundRows IsNot Nothing Then
                                            For d = 0 To foundRows.GetUpperBound(0)
                                                Dim nKeyID As String = foundRows(d).Item(_keyField).ToString
                                                Dim nDocName As String = foundRows(d).Item(_fldLevel2).ToString
                                                Dim nDocType As String = foundRows(d).Item(_docTypeFld).ToString
                                                Dim nDocPath As String = foundRows(d).Item(_docPathFld).ToString
                                                Dim fileExists As Boolean = False
                                                ' A row with an empty path counts as a missing file,
                                                ' so it is also drawn in red with the prefix.
                                                If nDocPath.Length > 0 Then fileExists = File.Exists(nDocPath)

                                                nDoc = nCat.Nodes.Add(nDocName)
                                                With nDoc
                                                    .NodeFont = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)

                                                    If _colorEnableDocColors Then
                                                        ' The type match ignores case, so 'PDF', 'Pdf' and
                                                        ' 'pdf' all pick _colorPDF. Any other type,
                                                        ' including an empty one, uses _colorDocName.
                                                        Select Case nDocType.ToLower
                                                            Case "word"
                                                                .ForeColor = _colorWord
                                                            Case "excel"
                                                                .ForeColor = _colorExcel
                                                            Case "pdf"
                                                                .ForeColor = _colorPDF
                                                            Case Else
                                                                .ForeColor = _colorDocName
                                                        End Select
                                                    Else
                                                        .ForeColor = _colorDocName
                                                    End If

                                                    ' A missing file overrides any type color and gets a
                                                    ' text prefix. Because saved expansion is matched by
                                                    ' text, the prefix also decides whether the saved
                                                    ' state for that document applies.
                                                    If Not fileExists Then
                                                        .ForeColor = Color.Red
                                                        nDocName = "FILE NOT FOUND: " & nDocName
                                                    End If

                                                    .Text = nDocName
                                                    .ToolTipText = ""
                                                    .Tag = _tagDoc
                                                    ' The record key becomes the node's Name.
                                                    ' SelectedRecordKeyID and the drag-drop handler
                                                    ' depend on this.
                                                    .Name = nKeyID

                                                    docCount += 1
                                                End With

                                                Dim treeDesc As String = foundRows(d).Item(_fldLevel3).ToString
                                                Dim toolTipTxt As String = ""
                                                ' A blank description still produces a child node,
                                                ' so each document built here has exactly one
                                                ' description child, which NodeMouseClick reads
                                                ' through Nodes.Item(0).
                                                If treeDesc.Length = 0 Then
                                                    treeDesc = "Enter Description"
                                                End If

                                                ' Shortens treeDesc to the width limit and builds a
                                                ' wrapped tooltip from the full text. The prefix it
                                                ' adds, such as '(PDF) ', is what
                                                ' UpdateTreeNodeColors and the '(Outlook)' menu
                                                ' check read later.
                                                ParseDescription(treeDesc, toolTipTxt, nDocType)
                                                nDesc = nDoc.Nodes.Add(treeDesc)
                                                With nDesc
                                                    .NodeFont = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                                                    .ForeColor = _colorDesc
                                                    .ToolTipText = toolTipTxt
                                                    .Text = treeDesc
                                                    .Tag = _tagDesc
                                                    ' The '-desc' suffix keeps each description's Name
                                                    ' distinct from its document's key.
                                                    .Name = nKeyID & "-desc"
                                                End With
                                            Next
                                            foundRows = Nothing
                                        End If
                                    Next
                                    distTbl = Nothing
                                End If
                                ' Set before the saved expansion is applied, and set again below
                                ' for the paths that skip this block.
                                _isLoaded = True
                                NodeStatusSettingsApply()
                            End If
                        End If
                    End If
                End If

                _isLoaded = True
                .ResumeLayout()
                .Refresh()
            End With

            ' Counts the document nodes added, including missing-file ones. It shows 0 when no
            ' base is chosen or the table is empty.
            Me.lblCount.Text = FormatNumber(docCount, 0) & " Documents"
        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
            'Do Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Turns the tree's pixel width into a rough character budget: a percentage chosen by the
    ''' rounded font size, minus 18. Example: a width of 400 at 9pt gives 400/100*13 = 52, and 52 -
    ''' 18 = 34 characters. For any font size other than 8, 9 or 10, prcnt stays 0 and the result is
    ''' -18.
    ''' </summary>
    Private Function CalculateMaxWidthText() As Integer
        Dim maxWidth As Integer = 0
        Dim prcnt As Single = 0
        Try
            Select Case CInt(Me.Font.Size)
                Case 10
                    prcnt = 12
                Case 9
                    prcnt = 13
                Case 8
                    prcnt = 14.5
            End Select
            ' The / operator gives a Double and CInt rounds it. A width of 350 at 8pt gives
            ' 350/100*14.5 = 50.75, which rounds to 51, and 51 - 18 = 33.
            maxWidth = CInt(Me.TreeView1.Width / 100 * prcnt)
            maxWidth -= 18
        Catch ex As Exception
            'do nothing
        End Try
        Return maxWidth
    End Function

    ''' <summary>
    ''' Rewrites both ByRef arguments. thisDesc becomes a shortened one-line label, and thisToolTip
    ''' becomes the full text wrapped into lines. Words are added to the label only while its length
    ''' is below the limit, so the label can run past the limit by one word.
    ''' </summary>
    Private Sub ParseDescription(ByRef thisDesc As String, ByRef thisToolTip As String, ByVal docType As String)
        Dim nAry() As String = thisDesc.Split(" "c)
        Dim nToolTip As String = ""
        Dim maxTextLen As Integer = CalculateMaxWidthText()
        Try
            thisDesc = ""
            thisToolTip = ""

            ' Example with a limit of 20 and 'Quarterly budget review notes for finance team': the
            ' label takes 'Quarterly ' (10), 'budget ' (17) and 'review ' (24), then stops. The
            ' tooltip breaks after 'review' and again after 'team'.
            For i As Integer = 0 To nAry.GetUpperBound(0)
                If thisDesc.Length < maxTextLen Then thisDesc &= nAry(i) & " "
                nToolTip &= nAry(i) & " "
                ' A tooltip line is flushed once it reaches the limit, so lines end on whole
                ' words. Each flushed line ends with CrLf, including the last one if it was
                ' flushed here.
                If nToolTip.Length >= maxTextLen Then
                    thisToolTip &= nToolTip.Trim & vbCrLf
                    nToolTip = ""
                End If
            Next

            If nToolTip.Length > 0 Then thisToolTip &= nToolTip.Trim
            ' '...' is appended even when the whole description fits. For example, 'Enter
            ' Description' becomes 'Enter Description...'.
            thisDesc = thisDesc.Trim & "..."
            ' The type prefix, such as '(Word) ', is added after shortening, so it does not count
            ' against the limit.
            If docType.Length > 0 Then thisDesc = "(" & docType & ") " & thisDesc
        Catch ex As Exception
            'Do Nothing
        Finally
            nAry = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current colors and drops the reference to the sorted table. Expansion state is
    ''' saved elsewhere, not here.
    ''' </summary>
    Friend Sub CloseTreeview()
        SaveNodeColorSettings()
        _dtTbl = Nothing
    End Sub
#End Region

#Region " Base Manipulation "
    Private Sub btnBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBase.Click
        ' Drops the base menu down directly under the button.
        Me.mnuBase.Show(Me.btnBase, 0, Me.btnBase.Height)
    End Sub

    Private Sub miBaseNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBaseNew.Click
        On Error Resume Next
        Me.mnuBase.Close()
        ' An empty key with isBaseItem True asks for a new base record.
        RaiseEvent _DataAddEditRecord("", False, True)
    End Sub

    Private Sub miBaseDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBaseDelete.Click
        On Error Resume Next
        Me.mnuBase.Close()
        Dim selectedBase As String = Me.cboBase.Text
        If selectedBase.Length > 0 Then
            ' removeDocument True, together with the current base name, asks for that base to be
            ' deleted.
            RaiseEvent _DataAddEditRecord(selectedBase, True, True)
        End If
    End Sub

    Private Sub miBaseEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBaseEdit.Click
        On Error Resume Next
        Me.mnuBase.Close()
        Dim selectedBase As String = Me.cboBase.Text
        If selectedBase.Length > 0 Then
            RaiseEvent _DataAddEditRecord(selectedBase, False, True)
        End If
    End Sub

    Private Sub miBaseCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBaseCopy.Click
        On Error Resume Next
        Me.mnuBase.Close()
        Dim selectedBase As String = Me.cboBase.Text
        If selectedBase.Length > 0 Then
            ' The copy request carries the base name from cboBase, not a key.
            RaiseEvent _DataCopyBaseRecord(selectedBase)
        End If
    End Sub
#End Region

#Region " Category Manipulation "
    ''' <summary>
    ''' After a Collapse, this opens each category so that document names show while descriptions
    ''' stay hidden. Otherwise it opens every node.
    ''' </summary>
    Private Sub btnExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExpand.Click
        On Error Resume Next
        If _categoriesExpanded Then
            With Me.TreeView1
                If .Nodes.Count > 0 Then
                    For Each nNode As TreeNode In .Nodes
                        For Each nChild As TreeNode In nNode.Nodes
                            nChild.Expand()
                        Next
                    Next
                End If
            End With
        Else
            Me.TreeView1.ExpandAll()
        End If
        ' Cleared on every click, so a second click opens everything.
        _categoriesExpanded = False
    End Sub

    Private Sub btnCollapse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCollapse.Click
        ' Leaves only the root open, showing just the category list.
        Me.TreeView1.CollapseAll()
        If Me.TreeView1.Nodes.Count > 0 Then
            Me.TreeView1.Nodes.Item(0).Expand()
            _categoriesExpanded = True
        End If
    End Sub

    ''' <summary>
    ''' Checks whether any category is open, raises a reload that also refreshes the base list, and
    ''' then opens everything if one was. RaiseEvent runs its handlers before returning, so if a
    ''' handler rebuilds the tree, ExpandAll acts on the new nodes.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        On Error Resume Next
        Dim somethingIsExpanded As Boolean = False
        With Me.TreeView1
            If .Nodes.Count > 0 Then
                For Each nNode As TreeNode In .Nodes
                    For Each nChild As TreeNode In nNode.Nodes
                        If nChild.IsExpanded Then
                            somethingIsExpanded = True
                            ' Exit For leaves only the inner loop, so the scan ends for that root
                            ' node.
                            Exit For
                        End If
                    Next
                Next
            End If

            _isLoaded = False
            RaiseEvent _DataLoadTreeview(Me.cboBase.Text, True)

            If somethingIsExpanded Then
                .ExpandAll()
            End If
        End With
    End Sub

    Private Sub ShowErrorMessage(ByRef ex As Exception)
        ' Shows the message followed by the full exception text, including the stack trace, in an
        ' information box.
        Dim msg As String = ex.Message & vbCrLf & vbCrLf & ex.ToString
        MessageBox.Show(msg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

#Region " Treeview Drag/Drop Events "
    ''' <summary>
    ''' Blinks lblDrop between white and _flashColor every 100 ms while the pointer or a drag is
    ''' over the label.
    ''' </summary>
    Private WithEvents _dropTimer As New Timer
    Dim _flashColor As Color = Color.Yellow

    Private Sub TreeView1_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag
        On Error Resume Next
        ' Any node can start a drag. DragDrop later rejects base and category nodes.
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub TreeView1_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        On Error Resume Next
        ' Only tree nodes are accepted over the tree. Files from outside get no effect here and
        ' have to be dropped on lblDrop.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Moves the selection to the node under the pointer, so that DragDrop can read the drop target
    ''' from SelectedNode. When the selection is already that node it exits early, and the last
    ''' computed effect stays in place.
    ''' </summary>
    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        Dim ptThisPoint As New Point
        Dim nParent As TreeNode = Nothing
        Try
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
                ' e.X and e.Y are screen coordinates, so they are converted to the tree's client
                ' area before hit-testing.
                ptThisPoint = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
                nParent = Me.TreeView1.GetNodeAt(ptThisPoint)
                If Me.TreeView1.SelectedNode Is nParent Then Exit Sub

                Me.TreeView1.SelectedNode = nParent

                ' Mark the drop location. If it there is not a valid node there,
                ' this does nothing.
                Dim nNewNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

                ' Prevent dropping of a node onto self or any child nodes.
                While (Not nParent Is Nothing)
                    If nParent Is nNewNode Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                    nParent = nParent.Parent
                End While

                ' Finally, assuming no circular dependency, allow the move.
                e.Effect = DragDropEffects.Move
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a document into the category that holds the drop target. Dragging a description moves
    ''' its document. It then raises _DocumentMoved with the document's key and the target category.
    ''' A category left empty by the move is removed, and the tree is re-sorted.
    ''' </summary>
    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        Dim nNewNode As TreeNode = Nothing
        Dim nParent As TreeNode = Nothing
        Dim origCat As String = ""
        Dim nextCat As String = ""

        Try
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
                ' Retrieve the node that was dragged.
                nNewNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

                If Not nNewNode Is Nothing Then
                    If nNewNode.Tag IsNot Nothing Then
                        Select Case nNewNode.Tag.ToString
                            Case _tagBase, _tagCat
                                Exit Sub
                            Case _tagDoc
                                ' nextCat holds the dragged document's current category. origCat,
                                ' set below, holds the target's category.
                                nextCat = nNewNode.Parent.Text.Trim
                            Case _tagDesc
                                nNewNode = nNewNode.Parent
                                nextCat = nNewNode.Parent.Text.Trim
                        End Select
                    End If
                Else
                    Exit Sub
                End If

                ' The target comes from SelectedNode, which DragOver kept on the node under the
                ' pointer.
                nParent = Me.TreeView1.SelectedNode
                If nParent IsNot Nothing Then
                    If nParent.Tag IsNot Nothing Then
                        Select Case nParent.Tag.ToString
                            Case _tagBase
                                Exit Sub
                            Case _tagCat
                                origCat = nParent.Text
                            Case _tagDoc
                                nParent = nParent.Parent
                                origCat = nParent.Text
                            Case _tagDesc
                                ' A description's category is two levels up.
                                nParent = nParent.Parent.Parent
                                origCat = nParent.Text.Trim
                        End Select
                    End If
                Else
                    Exit Sub
                End If

                'Exit if new Parent is same as original parent
                If (origCat = nextCat) Then
                    Exit Sub
                End If

                Dim oldParent As TreeNode = Nothing
                ' Detects a category that the move will leave empty: the document is its first
                ' child and its only child. That category is removed after the move.
                If nNewNode.Index = 0 Then
                    oldParent = nNewNode.Parent
                    If oldParent.Nodes.Count = 1 Then
                        If (oldParent.Tag.ToString <> _tagCat) Then
                            oldParent = Nothing
                        End If
                    Else
                        oldParent = Nothing
                    End If
                End If

                ' The node is detached first because a TreeNode can belong to only one collection
                ' at a time.
                nNewNode.Remove()

                If nParent IsNot Nothing Then
                    nParent.Nodes.Add(nNewNode)
                    nNewNode.EnsureVisible()
                    Me.TreeView1.SelectedNode = nNewNode
                    _selectedNode = nNewNode

                    ' Selecting the moved node first makes SelectedRecordKeyID return its key.
                    Dim prntID As String = SelectedRecordKeyID()
                    If prntID.Length > 0 Then RaiseEvent _DocumentMoved(prntID, origCat)

                    If oldParent IsNot Nothing Then
                        oldParent.Remove()
                    End If

                    ' With no custom sorter, TreeView.Sort orders every level alphabetically by
                    ' text, which places the appended node among its new siblings.
                    Me.TreeView1.Sort()
                End If
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Dropped files go to AddMultipleFiles with filesWereDropped True, which may ask for a new
    ''' category. The blinking stops afterward.
    ''' </summary>
    Private Sub lblDrop_DragDrop(sender As Object, e As DragEventArgs) Handles lblDrop.DragDrop
        Dim fileAry() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        If fileAry IsNot Nothing Then
            AddMultipleFiles(fileAry, True)
        End If
        fileAry = Nothing
        Me.lblDrop.BackColor = Color.White
        _dropTimer.Enabled = False
    End Sub

    Private Sub lblDrop_DragEnter(sender As Object, e As DragEventArgs) Handles lblDrop.DragEnter
        ' Starts the blinking and accepts only file-list data.
        _dropTimer.Interval = 100
        _dropTimer.Enabled = True
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

    Private Sub lblDrop_MouseEnter(sender As Object, e As EventArgs) Handles lblDrop.MouseEnter
        _dropTimer.Interval = 100
        _dropTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Handles both MouseLeave and DragLeave, stopping the blink and restoring white.
    ''' </summary>
    Private Sub lblDrop_MouseLeave(sender As Object, e As EventArgs) Handles lblDrop.MouseLeave, lblDrop.DragLeave
        Me.lblDrop.BackColor = Color.White
        _dropTimer.Enabled = False
    End Sub

    Private Sub _dropTimer_Tick(sender As Object, e As EventArgs) Handles _dropTimer.Tick
        ' Any BackColor other than white counts as the flash state and is reset to white.
        If Me.lblDrop.BackColor = Color.White Then
            Me.lblDrop.BackColor = _flashColor
        Else
            Me.lblDrop.BackColor = Color.White
        End If
    End Sub
#End Region

#Region " Document Manipulation "
    ''' <summary>
    ''' A right-click does not change the TreeView's selection by itself, so this first selects the
    ''' clicked node. It then shows mnuNode1 with items chosen by that node's level. Nodes without a
    ''' Tag get no menu.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Me.TreeView1.SelectedNode = e.Node
                _selectedNode = e.Node
                If _selectedNode.Tag IsNot Nothing Then
                    Dim nTag As String = _selectedNode.Tag.ToString
                    Dim nodeTxt As String = _selectedNode.Text

                    Dim isDoc As Boolean = (nTag = _tagDoc) Or (nTag = _tagDesc)
                    If isDoc Then
                        If nTag = _tagDoc Then
                            ' For a document, the Outlook check reads its description child, whose
                            ' text ParseDescription prefixed with the document type.
                            If _selectedNode.Nodes IsNot Nothing Then nodeTxt = _selectedNode.Nodes.Item(0).Text
                        End If
                        ' Open Message appears only when Outlook controls are on and the
                        ' description starts with '(Outlook)'.
                        Me.miN1OpenMsg.Visible = _showOutlook And (nodeTxt.StartsWith("(Outlook)"))
                    Else
                        Me.miN1OpenMsg.Visible = False
                    End If

                    Me.miAddOutlookMsg.Visible = _showOutlook
                    Me.miFileLocation.Visible = isDoc
                    Me.miN1MoveCats.Visible = (nTag = _tagCat)
                    ' Edit Category shows only for root or category nodes that have children.
                    Me.miUpdateCategory.Visible = (Not isDoc) And (_selectedNode.Nodes.Count > 0)
                    Me.miUpdateDesc.Visible = (nTag = _tagDesc)
                    Me.sepFile1.Visible = isDoc
                    Me.sepFile2.Visible = isDoc
                    Me.miN1EditDoc.Visible = isDoc
                    Me.miN1CopyDoc.Visible = isDoc
                    Me.miN1RemoveDoc.Visible = isDoc
                    Me.miN1EmailDoc.Visible = isDoc
                    Me.miN1Mailbox.Visible = isDoc

                    Me.mnuNode1.Show(CType(sender, Control), e.X, e.Y)
                End If
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For a document or description, sets the selected node's expansion to match its parent's,
    ''' then raises _DocumentOpen with the email, mailbox and folder flags all False. Layout is
    ''' suspended around both steps.
    ''' </summary>
    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        Try
            With Me.TreeView1
                If .SelectedNode IsNot Nothing Then
                    Dim nTag As String = .SelectedNode.Tag.ToString
                    If (nTag = _tagDoc) Or (nTag = _tagDesc) Then
                        .SuspendLayout()
                        If .SelectedNode.Parent.IsExpanded Then
                            .SelectedNode.Expand()
                        Else
                            .SelectedNode.Collapse()
                        End If
                        OpenOrEmailDocument(False, False)
                        .ResumeLayout()
                    End If
                End If
            End With
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    Private Sub miFileLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFileLocation.Click
        On Error Resume Next
        Dim nSelectedNode As String = SelectedRecordKeyID()
        If nSelectedNode.Length > 0 Then
            ' openFolderLocation True asks for the file's folder rather than the file itself.
            RaiseEvent _DocumentOpen(nSelectedNode, False, False, True)
        End If
    End Sub

    Private Sub miN1MoveCats_Click(sender As Object, e As EventArgs) Handles miN1MoveCats.Click
        Dim selectedCategory As String = SelectedRecordCategory()
        If selectedCategory.Length > 0 Then
            ' Only category nodes show this item. The event carries the base and the category to
            ' be re-sorted.
            RaiseEvent _RecategorizeFiles(Me.cboBase.Text, selectedCategory)
        End If
    End Sub

    Private Sub miN1EmailDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miN1EmailDoc.Click
        OpenOrEmailDocument(True, False)
    End Sub

    Private Sub miN1Mailbox_Click(sender As Object, e As EventArgs) Handles miN1Mailbox.Click
        OpenOrEmailDocument(False, True)
    End Sub

    ''' <summary>
    ''' Shared by double-click and by the email and mailbox items. It raises nothing when the
    ''' selection is not a document or description, because the key is then empty.
    ''' </summary>
    Private Sub OpenOrEmailDocument(ByVal emailDoc As Boolean, ByVal addToMailbox As Boolean)
        On Error Resume Next
        Dim selectedRecordKeyID As String = Me.SelectedRecordKeyID()
        If selectedRecordKeyID.Length > 0 Then
            RaiseEvent _DocumentOpen(selectedRecordKeyID, emailDoc, addToMailbox, False)
        End If
    End Sub

    Private Sub miN1OpenMsg_Click(sender As Object, e As EventArgs) Handles miN1OpenMsg.Click
        On Error Resume Next
        Dim selectedRecordKeyID As String = Me.SelectedRecordKeyID()
        If selectedRecordKeyID.Length > 0 Then
            RaiseEvent _OutlookMessageOpen(selectedRecordKeyID)
        End If
    End Sub

    Private Sub miN1AddImage_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClipBrdImage.Click
        AddFilesFromClipboard(True, False, False)
    End Sub

    Private Sub miClipbrdText_Click(sender As Object, e As EventArgs) Handles miClipBrdText.Click
        AddFilesFromClipboard(False, True, False)
    End Sub

    Private Sub miClipBrdFiles_Click_1(sender As Object, e As EventArgs) Handles miClipBrdFiles.Click
        AddFilesFromClipboard(False, False, True)
    End Sub

    Private Sub miAddOutlookMsg_Click(sender As Object, e As EventArgs) Handles miAddOutlookMsg.Click
        RaiseEvent _OutlookAddMessages(Me.cboBase.Text)
    End Sub

    ''' <summary>
    ''' One of the three flags is expected to be set, and they are tested in the order image, text,
    ''' files. An image or text is written into the base's files folder as
    ''' '&lt;category&gt;_Image.bmp' or '&lt;category&gt;_Text.txt', so a second paste into the same
    ''' category replaces the first file. Files on the clipboard are passed by path without copying.
    ''' The event fires only if at least one file exists.
    ''' </summary>
    Private Sub AddFilesFromClipboard(ByVal isImage As Boolean, ByVal isText As Boolean, ByVal isFiles As Boolean)
        Dim selectedCategory As String = SelectedRecordCategory()
        Dim fName As String = ""
        Dim fileList As New List(Of String)

        Dim selectedBase As String = Me.cboBase.Text
        Dim parentID As String = BaseKeyIDByName(selectedBase)
        ' The folder comes from the base's key ID. fName is appended directly, for example the
        ' folder followed by 'Invoices_Image.bmp'.
        Dim filePath As String = gApp.AppFilesFolder(parentID, False)

        Try
            If isImage Then
                fName = selectedCategory & "_Image.bmp"
                ' A temporary PictureBox holds the clipboard image. The image and the box are
                ' disposed after saving.
                With New PictureBox
                    .Image = My.Computer.Clipboard.GetImage
                    If .Image IsNot Nothing Then
                        filePath &= fName
                        .Image.Save(filePath, System.Drawing.Imaging.ImageFormat.Bmp)
                        If File.Exists(filePath) Then fileList.Add(filePath)
                        .Image.Dispose()
                    End If
                    .Dispose()
                End With
            ElseIf isText Then
                Dim nText As String = My.Computer.Clipboard.GetText
                If nText.Length > 0 Then
                    fName = selectedCategory & "_Text.txt"
                    filePath &= fName
                    File.WriteAllText(filePath, nText)
                    If File.Exists(filePath) Then fileList.Add(filePath)
                End If
            ElseIf isFiles Then
                Dim nFile As IDataObject = Clipboard.GetDataObject
                If nFile IsNot Nothing Then
                    If nFile.GetDataPresent(DataFormats.FileDrop) Then
                        ' FileDrop data is an array of full paths. Empty paths and paths that no
                        ' longer exist are skipped.
                        For Each nFilePath As String In nFile.GetData(DataFormats.FileDrop)
                            If nFilePath.Length > 0 Then
                                If File.Exists(nFilePath) Then fileList.Add(nFilePath)
                            End If
                        Next
                    End If
                    nFile = Nothing
                End If
            End If

            If fileList.Count > 0 Then
                RaiseEvent _DocumentsAddMultiple(fileList, selectedBase, selectedCategory)
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    Private Sub miUpdateCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUpdateCategory.Click
        Dim nSelectedCategory As String = SelectedRecordCategory()
        If nSelectedCategory.Length > 0 Then
            ' The base name and the category text identify what to edit, since categories have no
            ' key.
            RaiseEvent _DataEditCategory(Me.cboBase.Text, nSelectedCategory)
        End If
    End Sub

    Private Sub miUpdateDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUpdateDesc.Click
        Dim selectedNodeKeyID As String = SelectedRecordKeyID()
        If selectedNodeKeyID.Length > 0 Then
            RaiseEvent _DataEditDescription(selectedNodeKeyID)
        End If
    End Sub

    ''' <summary>
    ''' Formats a new description the same way LoadTreeview does and writes it to the selected node,
    ''' so the selection must be the description node. Both parameters are local copies that
    ''' ParseDescription overwrites, so the tooltip passed in is replaced by one built from the new
    ''' text.
    ''' </summary>
    Friend Sub UpdateDescription(ByVal newDescription As String, ByVal toolTipText As String, ByVal docType As String)
        ParseDescription(newDescription, toolTipText, docType)
        Me.TreeView1.SelectedNode.Text = newDescription
        Me.TreeView1.SelectedNode.ToolTipText = toolTipText
    End Sub

    Private Sub miN1EditDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miN1EditDoc.Click
        AddEditOrRemoveDocument(False, False)
    End Sub

    Private Sub miN1CopyDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miN1CopyDoc.Click
        Dim selectedNodeKeyID As String = SelectedRecordKeyID()
        If selectedNodeKeyID.Length > 0 Then
            RaiseEvent _DataCopyRecord(selectedNodeKeyID)
        End If
    End Sub

    Private Sub miN1RemoveDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miN1RemoveDoc.Click
        AddEditOrRemoveDocument(False, True)
    End Sub

    Private Sub miN1AddMultDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miN1AddMultDoc.Click
        On Error Resume Next
        ' ShowOpenDialog returns the chosen paths joined by '|'. An empty result skips the add.
        Dim fileNames As String = ShowOpenDialog("Select One or More Files", "*.*", "", True)
        If fileNames.Length > 0 Then
            Dim fileAry() As String = fileNames.Split("|"c)
            AddMultipleFiles(fileAry, False)
            fileAry = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies the paths into a list and sends them with the current base and the selected category
    ''' through _DocumentsAddMultiple.
    ''' </summary>
    Friend Sub AddMultipleFiles(ByVal fileAry() As String, Optional ByVal filesWereDropped As Boolean = False)
        On Error Resume Next
        Dim fileList As New List(Of String)
        Dim cText As String
        Dim newCat As String
        For Each i As String In fileAry
            fileList.Add(i)
        Next
        cText = SelectedRecordCategory()
        ' Only dropped files prompt for a category, and only when chkNewCat is checked. An empty
        ' reply, which InputBox also returns on Cancel, keeps the selected category.
        If filesWereDropped And chkNewCat.Checked Then
            newCat = InputBox("Enter a New Category", "Update Category")
            If newCat.Length > 0 Then
                cText = newCat
            End If

        End If
        ' Expansion is saved before the event so that a reload inside it can restore the layout.
        NodeStatusSettingsSave()
        RaiseEvent _DocumentsAddMultiple(fileList, Me.cboBase.Text, cText)
    End Sub

    ''' <summary>
    ''' With addDocument False, this sends the selected document's key. It sends an empty key when
    ''' the selection is not a document or description.
    ''' </summary>
    Private Sub AddEditOrRemoveDocument(ByVal addDocument As Boolean, ByVal removeDocument As Boolean)
        On Error Resume Next
        Dim selectedRecID As String = ""
        If Not addDocument Then selectedRecID = SelectedRecordKeyID()
        RaiseEvent _DataAddEditRecord(selectedRecID, removeDocument, False)
    End Sub

    ''' <summary>
    ''' Removes the selected document from the tree, going through its description if that is what
    ''' is selected, and then removes the category if it is left empty. For other levels, nParent is
    ''' the selected node itself, which is removed only if it has no children.
    ''' </summary>
    Friend Sub RemoveSelectedItem()
        Try
            With Me.TreeView1
                If .SelectedNode IsNot Nothing Then
                    Dim nTag As String = .SelectedNode.Tag.ToString
                    Dim nParent As TreeNode = .SelectedNode
                    Select Case nTag
                        Case _tagDoc
                            nParent = .SelectedNode.Parent
                            .SelectedNode.Remove()
                        Case _tagDesc
                            nParent = .SelectedNode.Parent.Parent
                            .SelectedNode.Parent.Remove()
                        Case Else
                    End Select

                    If nParent IsNot Nothing Then
                        If nParent.Nodes.Count = 0 Then
                            nParent.Remove()
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the key stored in a document node's Name, reaching it from a description through
    ''' Parent. It returns an empty string for the root, a category or no selection, and most
    ''' callers check for that before raising an event.
    ''' </summary>
    Friend Function SelectedRecordKeyID() As String
        Dim nKeyID As String = ""
        Try
            With Me.TreeView1
                If .SelectedNode IsNot Nothing Then
                    Select Case .SelectedNode.Tag.ToString
                        Case _tagDoc
                            nKeyID = .SelectedNode.Name
                        Case _tagDesc
                            nKeyID = .SelectedNode.Parent.Name
                        Case Else
                    End Select
                End If
            End With
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
        Return nKeyID
    End Function

    ''' <summary>
    ''' Returns the category text for any level. The root gives its first category, and documents
    ''' and descriptions climb up to their category. It is empty when nothing is selected or the
    ''' root has no categories.
    ''' </summary>
    Friend Function SelectedRecordCategory() As String
        Dim nCat As String = ""
        Try
            With Me.TreeView1
                If .SelectedNode IsNot Nothing Then
                    Select Case .SelectedNode.Tag.ToString
                        Case _tagBase
                            If .SelectedNode.Nodes.Count > 0 Then
                                nCat = .SelectedNode.FirstNode.Text
                            End If
                        Case _tagCat
                            nCat = .SelectedNode.Text
                        Case _tagDoc
                            nCat = .SelectedNode.Parent.Text
                        Case _tagDesc
                            nCat = .SelectedNode.Parent.Parent.Text
                        Case Else
                    End Select
                End If
            End With
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
        Return nCat
    End Function
#End Region

#Region " Color Options "
    Private Sub btnColors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColors.Click
        ' Drops the color menu down directly under the button.
        Me.mnuColors.Show(Me.btnColors, 0, Me.btnColors.Height)
    End Sub

    Private Sub miClrBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClrBase.Click
        Me.mnuColors.Close()
        UpdateNodeColor(_tagBase)
    End Sub

    Private Sub miClrCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClrCat.Click
        Me.mnuColors.Close()
        UpdateNodeColor(_tagCat)
    End Sub

    Private Sub miClrDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClrDoc.Click
        Me.mnuColors.Close()
        UpdateNodeColor(_tagDoc)
    End Sub

    Private Sub miClrDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClrDesc.Click
        Me.mnuColors.Close()
        UpdateNodeColor(_tagDesc)
    End Sub

    ''' <summary>
    ''' Flips type coloring on or off, updates the menu label, saves the flag, and repaints the
    ''' document nodes at once.
    ''' </summary>
    Private Sub miDocColors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miDocColors.Click
        Me.mnuColors.Close()
        Dim nSetting As String = "0"
        Try
            _colorEnableDocColors = Not _colorEnableDocColors
            If _colorEnableDocColors Then
                Me.miDocColors.Text = "DISABLE Doc-Type Colors"
                nSetting = "1"
            Else
                Me.miDocColors.Text = "ENABLE Doc-Type Colors"
            End If
            UserPrefSave(_sectionKey, "EnableDocColors", nSetting, False)
            UpdateTreeNodeColors(_tagDoc, _colorDocName)
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each color is stored as the signed integer from ToArgb; Color.Black, for example, is stored
    ''' as -16777216. Empty or non-numeric values keep the field defaults. Afterward it sets the
    ''' toggle's label and tints each color menu item with its color.
    ''' </summary>
    Private Sub ReadNodeColorSettings()
        Dim nSetting As String = ""
        Try
            nSetting = UserPrefRead(_sectionKey, _tagBase & "-CLR", False)
            If nSetting.Length > 0 Then
                If IsNumeric(nSetting) Then
                    _colorBase = Color.FromArgb(CInt(nSetting))
                End If
            End If

            nSetting = UserPrefRead(_sectionKey, _tagCat & "-CLR", False)
            If nSetting.Length > 0 Then
                If IsNumeric(nSetting) Then
                    _colorCategory = Color.FromArgb(CInt(nSetting))
                End If
            End If

            nSetting = UserPrefRead(_sectionKey, _tagDoc & "-CLR", False)
            If nSetting.Length > 0 Then
                If IsNumeric(nSetting) Then
                    _colorDocName = Color.FromArgb(CInt(nSetting))
                End If
            End If

            nSetting = UserPrefRead(_sectionKey, _tagDesc & "-CLR", False)
            If nSetting.Length > 0 Then
                If IsNumeric(nSetting) Then
                    _colorDesc = Color.FromArgb(CInt(nSetting))
                End If
            End If

            nSetting = UserPrefRead(_sectionKey, "EnableDocColors", False)
            ' Only the exact string "1" enables type colors.
            _colorEnableDocColors = (nSetting = "1")
            If _colorEnableDocColors Then
                Me.miDocColors.Text = "DISABLE Doc-Type Colors"
            Else
                Me.miDocColors.Text = "ENABLE Doc-Type Colors"
            End If

            Me.miClrBase.ForeColor = _colorBase
            Me.miClrCat.ForeColor = _colorCategory
            Me.miClrDoc.ForeColor = _colorDocName
            Me.miClrDesc.ForeColor = _colorDesc
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes all four level colors as ARGB integers and the type-color flag as "1" or "0". The
    ''' read side parses the same format.
    ''' </summary>
    Private Sub SaveNodeColorSettings()
        Try
            UserPrefSave(_sectionKey, _tagBase & "-CLR", _colorBase.ToArgb.ToString, False)
            UserPrefSave(_sectionKey, _tagCat & "-CLR", _colorCategory.ToArgb.ToString, False)
            UserPrefSave(_sectionKey, _tagDoc & "-CLR", _colorDocName.ToArgb.ToString, False)
            UserPrefSave(_sectionKey, _tagDesc & "-CLR", _colorDesc.ToArgb.ToString, False)

            Dim nSetting As String = "0"
            If _colorEnableDocColors Then nSetting = "1"
            UserPrefSave(_sectionKey, "EnableDocColors", nSetting, False)
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the color dialog preset to the current color for the given level. A changed color is
    ''' stored, shown on its menu item, saved to preferences and repainted across the tree.
    ''' </summary>
    Private Sub UpdateNodeColor(ByVal nodeTag As String)
        Dim oldColor As Color = Color.Black
        Dim newColor As Color = Color.Black

        Try
            Select Case nodeTag
                Case _tagBase
                    oldColor = _colorBase
                Case _tagCat
                    oldColor = _colorCategory
                Case _tagDoc
                    oldColor = _colorDocName
                Case _tagDesc
                    oldColor = _colorDesc
            End Select

            newColor = ShowColorDialog(oldColor, True)
            If newColor <> oldColor Then
                Select Case nodeTag
                    Case _tagBase
                        _colorBase = newColor
                        miClrBase.ForeColor = newColor
                    Case _tagCat
                        _colorCategory = newColor
                        miClrCat.ForeColor = newColor
                    Case _tagDoc
                        _colorDocName = newColor
                        miClrDoc.ForeColor = newColor
                    Case _tagDesc
                        _colorDesc = newColor
                        miClrDesc.ForeColor = newColor
                End Select

                SaveNodeColorSettings()
                UpdateTreeNodeColors(nodeTag, newColor)
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks from the root through categories and documents to descriptions, repainting the level
    ''' named by nodeTag. The root must be Nodes(0). When type colors are on, a document's type is
    ''' read back from its description's prefix, because the tree keeps no type field. For example,
    ''' a description starting '(Excel) Q3 totals' picks _colorExcel. In that mode, documents with
    ''' no description child keep their current color.
    ''' </summary>
    Private Sub UpdateTreeNodeColors(ByVal nodeTag As String, ByVal newColor As Color)
        Dim catCount As Integer = 0

        Try
            With Me.TreeView1
                If nodeTag = _tagBase Then
                    .Nodes(0).ForeColor = newColor
                Else
                    For catCount = 0 To .Nodes(0).Nodes.Count - 1
                        If nodeTag = _tagCat Then
                            .Nodes(0).Nodes(catCount).ForeColor = newColor
                        Else
                            For Each docNode As TreeNode In .Nodes(0).Nodes(catCount).Nodes
                                If nodeTag = _tagDoc Then
                                    If _colorEnableDocColors Then
                                        If docNode.Nodes.Count > 0 Then
                                            Dim descText As String = docNode.Nodes(0).Text
                                            Select Case True
                                                ' ToUpper makes the prefix match case-insensitive,
                                                ' matching how LoadTreeview compares types.
                                                Case descText.ToUpper.StartsWith("(WORD)")
                                                    docNode.ForeColor = _colorWord
                                                Case descText.ToUpper.StartsWith("(EXCEL)")
                                                    docNode.ForeColor = _colorExcel
                                                Case descText.ToUpper.StartsWith("(PDF)")
                                                    docNode.ForeColor = _colorPDF
                                                Case Else
                                                    docNode.ForeColor = newColor
                                            End Select
                                        End If
                                    Else
                                        docNode.ForeColor = newColor
                                    End If
                                Else
                                    For Each descNode As TreeNode In docNode.Nodes
                                        descNode.ForeColor = newColor
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If

                .Refresh()
            End With
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub
#End Region

End Class
