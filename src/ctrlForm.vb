Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' It is intended to be the only control placed on a form,
''' and it builds its fields from a form definition text.
''' </summary>
''' <remarks></remarks>
Friend Class ctrlForm

    Private _blankContextMenu As New ContextMenu  'to suppress menu display for select controls
    ''' <summary>
    ''' Running top position for the next item. Every Add routine advances it, and grouped columns
    ''' rewind it.
    ''' </summary>
    Private _nextTop As Integer = 20
    Private _lastLblTop As Integer = 0
    Private _lastCtrlTop As Integer = 0
    Private _defLeft As Integer = 20
    Private _defLeftBtn As Integer = 20
    Private _btnSize As Integer = 24
    Private _lblGap As Integer = 6
    Private _rowGap As Integer = 12
    Private _tabCtr As Integer = 0
    ''' <summary>
    ''' A control whose height equals this value is treated as collapsed.
    ''' </summary>
    Private _collapseHeight As Integer = 4
    Private _isLoaded As Boolean = False
    Private _lastFormWidth As Integer = 0

    'form definition
    Private _tblName As String = ""
    Private _flds() As String = Nothing
    Private _lbls() As String = Nothing
    Private _typs() As String = Nothing
    Private _fmts() As String = Nothing
    Private _ctrls() As String = Nothing
    Private _viss() As String = Nothing
    Private _calc() As String = Nothing
    Private _reqs() As String = Nothing
    Private _btns() As String = Nothing
    Private _wids() As String = Nothing
    Private _grps() As String = Nothing
    Private _sect() As String = Nothing
    Private _lens() As String = Nothing
    Private _collapseFlds As List(Of String) = Nothing
    Private _showCloseButton As Boolean = True
    Private _allowControlStretch As Boolean = True

    ''' <summary>
    ''' Raised when the user clicks the OK button.
    ''' </summary>
    ''' <param name="userSelectedOK">
    ''' TRUE if they clicked OK.
    ''' FALSE if they clicked Cancel.
    ''' </param>
    ''' <remarks></remarks>
    Friend Event _RequestClose(ByVal userSelectedOK As Boolean)

    ''' <summary>
    ''' Raised when the user clicks a button that's defined within the form's control string.
    ''' </summary>
    ''' <param name="fldName">Name of the field </param>
    ''' <param name="btnText">Name of the button that was clicked </param>
    ''' <remarks></remarks>
    Friend Event _ButtonClicked(ByVal fldName As String, ByVal btnText As String)

    ''' <summary>
    ''' Raised when the value within the field is first completed by the user.
    ''' </summary>
    ''' <param name="fldName">Name of the field </param>
    ''' <param name="fldValue">Value within the field </param>
    ''' <remarks></remarks>
    Friend Event _FieldValueChanged(ByVal fldName As String, ByVal fldValue As String)

    ''' <summary>
    ''' Raised after the form is built based on the form definition.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Event _FillListData()

    Private _origRow As DataRow = Nothing 'used to restore values when data row read returns FALSE
    Private _backcolorDark As Color = gApp.AppDefaultBackcolor
    Private _backcolorLight As Color = Color.White

    ''' <summary>
    ''' Returns the Height of the control.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property ControlHeight As Integer
        Get
            Return Me.Height
        End Get
    End Property

    ''' <summary>
    ''' Tells control whether or not to display the OK/Cancel button.
    ''' Default is TRUE.
    ''' </summary>
    ''' <remarks></remarks>
    Friend WriteOnly Property ShowCloseButton As Boolean
        Set(value As Boolean)
            _showCloseButton = value
            ' Only the OK button is hidden; Cancel stays. CreateForm reads the flag when deciding
            ' whether to hide the toolbar, so set it before CreateForm.
            btnOK.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Tells control whether or not to stretch the controls to use the width of the form.
    ''' Default is TRUE.
    ''' </summary>
    ''' <remarks></remarks>
    Friend WriteOnly Property AllowControlStretch As Boolean
        Set(value As Boolean)
            ' Read while controls are built, so it takes effect only when set before CreateForm.
            _allowControlStretch = value
        End Set
    End Property

    ''' <summary>
    ''' Read/write which fields are currently collapsed on the form.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property CollapsedFields As String
        Get
            Dim retValue As String = ""

            If _isLoaded Then

                'return the names for collapsed fields
                If _collapseFlds IsNot Nothing Then
                    For Each oneField In _collapseFlds
                        If oneField.Length > 0 Then
                            Dim ctrl As Control = FindMyControl(oneField)
                            If ctrl IsNot Nothing Then
                                ' Collapsed state is not stored anywhere else. A field counts as
                                ' collapsed only when its height equals _collapseHeight (4 px)
                                ' exactly.
                                If ctrl.Height = _collapseHeight Then
                                    'the control is collapsed, add field to list
                                    retValue &= oneField & "|"
                                End If
                            End If
                        End If
                    Next
                End If
                ' Result looks like "notes|tags" with no trailing pipe. It is empty when nothing
                ' is collapsed or the form is not loaded.
                If retValue.Length > 0 Then retValue = retValue.TrimEnd("|")
            End If

            Return retValue
        End Get
        Set(value As String)
            If _isLoaded Then
                'set collapsed field list
                If value IsNot Nothing Then
                    If value.Length > 0 Then
                        Dim flds() As String = value.Split("|")

                        For Each oneField In flds
                            ' Names not registered as collapsible, such as saved names that no
                            ' longer exist in the definition, are ignored. Setting only collapses
                            ' the listed fields and never expands others.
                            If _collapseFlds.Contains(oneField) Then
                                ExpandCollapseField(oneField, True)
                            End If
                        Next

                        flds = Nothing
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Given the table structure, create the field labels, find and enter controls based on saved information.
    ''' </summary>
    ''' <param name="designText">Full definition text for this form.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CreateForm(ByVal designText As String) As Boolean
        Dim success As Boolean = False
        Dim lines() As String = Nothing
        Dim lineCtr As Integer = 0

        Try
            If designText.Length > 0 Then
                ' A form already shown saves its settings under its own table first.
                If _isLoaded Then Call ClearControl()
                'reset collapse field list
                _collapseFlds = New List(Of String)
                pnlForm.AutoScroll = False

                'parse the designText into components
                lines = designText.Split(vbCrLf)
                For lineCtr = 0 To lines.GetUpperBound(0)
                    lines(lineCtr) = lines(lineCtr).Trim
                    lines(lineCtr) = lines(lineCtr).Replace(vbLf, "")
                    If lines(lineCtr).Length > 1 Then
                        ' A definition line is expected as a declaration with a quoted,
                        ' pipe-separated value, e.g. Private Shared _fldNames As String =
                        ' "id|name". After the prefix is dropped, the line starts with the list
                        ' name, and the value is everything after " = " with the quotes removed.
                        lines(lineCtr) = lines(lineCtr).Replace("Private Shared _", "").Trim
                        Dim ctrTxt As String = lines(lineCtr).Substring(lines(lineCtr).IndexOf(" = ") + 3).Trim

                        ctrTxt = ctrTxt.Replace("""", "")

                        ' Lines are matched by prefix. Any line not starting with one of these
                        ' names is skipped. The table name becomes the key for saved settings.
                        If lines(lineCtr).StartsWith("table") Then
                            _tblName = ctrTxt
                        ElseIf lines(lineCtr).StartsWith("fldNames") Then
                            'field name
                            _flds = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldLabels") Then
                            'field label
                            _lbls = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldTypes") Then
                            'field type
                            _typs = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldLengths") Then
                            'field length
                            _lens = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldFormats") Then
                            'field format
                            _fmts = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldRequired") Then
                            'field required
                            _reqs = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldVisible") Then
                            'field visible
                            _viss = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldCalcs") Then
                            'field calculation to do if anything
                            _calc = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldControls") Then
                            'field control type
                            _ctrls = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldButtons") Then
                            'field buttons to show if anything
                            _btns = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldWidths") Then
                            'field width adjustments
                            _wids = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldGroups") Then
                            'field group grid definition
                            _grps = ctrTxt.Split("|")
                        ElseIf lines(lineCtr).StartsWith("fldSections") Then
                            'logical break start before this field
                            _sect = ctrTxt.Split("|")
                        Else
                            'ignore any other definition lines
                        End If
                    End If
                Next
            End If

            'clear controls
            pnlForm.SuspendLayout()
            pnlForm.Visible = False
            Call ClearControl()
            _defLeftBtn = _defLeft

            'increase the width of the left most button column to allow for the longest label
            'determine the maximum label width and set that as the left position for the buttons
            Dim fontToUse As Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size, FontStyle.Bold)
            Dim ctr As Integer = 0
            ' All per-field lists are parallel: index i in every list describes the same field.
            ' Each list needs at least as many entries as fldNames, or an index lookup throws and
            ' the whole build is logged and returns False.
            For ctr = 0 To _viss.GetUpperBound(0)
                If _viss(ctr) = "x" Then
                    If _btns(ctr).Length > 0 And _lbls(ctr).Length > 0 Then
                        Dim labelTxt As String = _lbls(ctr)
                        ' The " (000)" suffix reserves room for the remaining-character count that
                        ' TextBoxKeyDown appends to the label while typing.
                        If _typs(ctr) = "VARCHAR" Then labelTxt &= " (000)"
                        Dim sz As Size = TextRenderer.MeasureText(labelTxt, fontToUse)
                        ' Only visible fields with both a label and custom buttons count, because
                        ' their buttons start at _defLeftBtn on the label's row. Example: the
                        ' widest such label measures 90 px, giving 96 here and 112 after the 16 px
                        ' gap below.
                        If sz.Width + 6 > _defLeftBtn Then
                            _defLeftBtn = sz.Width + 6
                        End If
                    End If
                End If
            Next
            ' The 16 px gap is added only when some label widened the column. Otherwise buttons
            ' start at _defLeft.
            If _defLeftBtn <> _defLeft Then _defLeftBtn += 16

            'create new controls
            _nextTop = 20
            _tabCtr = 0

            If _flds IsNot Nothing Then
                For ctr = 0 To _flds.GetUpperBound(0)
                    If _viss(ctr) = "x" Then
                        If _sect(ctr).Length > 0 Then AddSectionHeader(_sect(ctr))

                        ' Every type except chktxt gets a label named "lbl" plus the field name
                        ' before its control. The Add routines find that label to place buttons
                        ' beside it, so it must exist first. Unknown control types add nothing.
                        If _ctrls(ctr) = "txt" Or _ctrls(ctr).StartsWith("txt-") Then
                            'create a textbox in the proper position. Buttons are created inside this function
                            AddFieldLabel(_flds(ctr), _lbls(ctr), _reqs(ctr), _grps(ctr))
                            AddTextBox(_flds(ctr), _lbls(ctr), _typs(ctr), _reqs(ctr), _btns(ctr), _lens(ctr), _ctrls(ctr), _wids(ctr), _grps(ctr), _fmts(ctr))
                        ElseIf _ctrls(ctr) = "chktxt" Then
                            AddCheckBox(_flds(ctr), _lbls(ctr), _typs(ctr), _reqs(ctr), _btns(ctr), _ctrls(ctr), _wids(ctr), _grps(ctr))
                        ElseIf _ctrls(ctr) = "cbo" Or _ctrls(ctr).StartsWith("cbo-") Then
                            AddFieldLabel(_flds(ctr), _lbls(ctr), _reqs(ctr), _grps(ctr))
                            AddComboBox(_flds(ctr), _lbls(ctr), _typs(ctr), _reqs(ctr), _btns(ctr), _ctrls(ctr), _wids(ctr), _grps(ctr))
                        ElseIf _ctrls(ctr) = "lst" Or _ctrls(ctr).StartsWith("lst-") Then
                            AddFieldLabel(_flds(ctr), _lbls(ctr), _reqs(ctr), _grps(ctr))
                            AddListBox(_flds(ctr), _lbls(ctr), _typs(ctr), _reqs(ctr), _btns(ctr), _ctrls(ctr), _wids(ctr), _grps(ctr))
                        ElseIf _ctrls(ctr) = "chklst" Or _ctrls(ctr).StartsWith("chklst-") Then
                            AddFieldLabel(_flds(ctr), _lbls(ctr), _reqs(ctr), _grps(ctr))
                            AddCheckedListbox(_flds(ctr), _lbls(ctr), _typs(ctr), _reqs(ctr), _btns(ctr), _ctrls(ctr), _wids(ctr), _grps(ctr))
                        ElseIf _ctrls(ctr) = "image" Or _ctrls(ctr).StartsWith("image-") Then
                            AddFieldLabel(_flds(ctr), _lbls(ctr), _reqs(ctr), _grps(ctr))
                            AddImageFieldControl(_flds(ctr), _lbls(ctr), _typs(ctr), _reqs(ctr), _btns(ctr), _ctrls(ctr), _wids(ctr), _grps(ctr))
                        End If
                    End If
                Next

                pnlForm.AutoScroll = True
                pnlForm.Visible = True
                pnlForm.ResumeLayout()
                pnlForm.Refresh()
                ' Width baseline for ctrlForm_Resize. _isLoaded has to be True before ReadSettings
                ' runs, because ReadSettings and the CollapsedFields setter do nothing while it is
                ' False.
                _lastFormWidth = pnlForm.Width

                'set that we're done loading
                _isLoaded = True

                'set any previously saved settings
                Call ReadSettings()
            End If

            'set collapse/expand button visibility
            Dim dIsVisible As Boolean = False
            If _collapseFlds.Count > 0 Then dIsVisible = True
            btnCollapse.Visible = dIsVisible
            btnExpand.Visible = dIsVisible
            sepCollapse.Visible = dIsVisible

            ' With neither collapse buttons nor the OK button shown, the toolbar is hidden and its
            ' height goes to the panel. Example: a 25 px strip moves the panel up 25 and makes it
            ' 25 taller.
            If dIsVisible = False And _showCloseButton = False Then
                Dim h As Integer = ToolStrip1.Height
                ToolStrip1.Visible = False
                pnlForm.Top -= h
                pnlForm.Height += h
            End If

            ' Raised only after every control exists, so handlers can fill lists by field name
            ' with FillControlList.
            RaiseEvent _FillListData()
            success = True
        Catch ex As Exception
            Call WriteToLog(ex)
        Finally
            lines = Nothing
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Clear all controls to allow for show of different controls.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ClearControl()
        ' SaveSettings must run before any control is removed. CollapsedFields reads the collapsed
        ' state from the live control heights and returns nothing once _isLoaded is False.
        On Error Resume Next

        'save any unsaved settings
        Call SaveSettings()

        If pnlForm.Controls.Count > 0 Then
            ' The outer loop repeats until the collection is empty, in case removing during the
            ' For Each leaves some controls behind.
            While pnlForm.Controls.Count <> 0
                For Each ctrl As Control In pnlForm.Controls
                    pnlForm.Controls.Remove(ctrl)
                Next
            End While
        End If

        ' While not loaded, resizing, saving settings and the CollapsedFields property do nothing
        ' until the next CreateForm.
        _isLoaded = False
    End Sub

    ''' <summary>
    ''' Clear all controls that used when the control is completed for the user WHEN THE USER CLOSES THE WINDOW.
    ''' If you want to temporarily clear the controls, use the ClearControl routine.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub CloseControl()
        ' Unlike ClearControl, this also drops the definition lists and the record snapshot. The
        ' data methods need a new CreateForm afterwards.
        On Error Resume Next

        'do the ClearControl function
        Call ClearControl()

        'clear additional variables
        _flds = Nothing
        _lbls = Nothing
        _typs = Nothing
        _fmts = Nothing
        _ctrls = Nothing
        _viss = Nothing
        _calc = Nothing
        _reqs = Nothing
        _btns = Nothing
        _wids = Nothing
        _grps = Nothing
        _sect = Nothing
        _lens = Nothing
        _origRow = Nothing
    End Sub

    ''' <summary>
    ''' Read settings from app settings variables.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ReadSettings()
        Dim fldStr As String = ""

        Try
            If _isLoaded Then
                'collapsed fields
                fldStr = GetSetting(My.Application.Info.AssemblyName, "CollapsedFields", _tblName, "")
                If fldStr.Length > 0 Then Me.CollapsedFields = fldStr
            End If

        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Save any appropriate settings to app settings variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveSettings()
        Dim fldStr As String = ""

        Try
            If _isLoaded Then
                'collapsed fields
                fldStr = Me.CollapsedFields
                ' Even an empty string is written, so a form with nothing collapsed replaces the
                ' previously saved list.
                SaveSetting(My.Application.Info.AssemblyName, "CollapsedFields", _tblName, fldStr)
            End If

        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This function adjusts the field width and returns the position within the group for the specified control.
    ''' </summary>
    ''' <param name="fldWidth">original width of control [BYREF]</param>
    ''' <param name="keepFullWidth">TRUE if control should keep full width / FALSE if not [BYREF]</param>
    ''' <param name="leftPos">left position of where to put the control [BYREF]</param>
    ''' <param name="topPos">top position of where to put the control [BYREF]</param>
    ''' <param name="grpTag">group definition (position-total_width)</param>
    ''' <param name="lastItmTop">top of the last item that was set</param>
    ''' <remarks></remarks>
    Private Sub AdjustByGroupTag(ByRef fldWidth As Integer, ByRef keepFullWidth As Boolean, ByRef leftPos As Integer, ByRef topPos As Integer, ByVal grpTag As String, ByVal lastItmTop As Integer)
        Dim position As String = ""
        Dim groupWidth As String = ""

        Try
            ' Tag format is "position-total". It splits the usable width into total equal columns
            ' with 4 px gaps. Example: fldWidth 400 with "2-4" gives width 100 and left 20 + 100 +
            ' 4 = 124. "1-4" keeps the left at _defLeft.
            If grpTag.Length > 0 And grpTag.Contains("-") Then
                keepFullWidth = False
                position = grpTag.Substring(0, grpTag.IndexOf("-"))
                groupWidth = grpTag.Substring(grpTag.IndexOf("-") + 1)

                ' Non-numeric parts leave the width and left unchanged. keepFullWidth is still
                ' cleared, so the control will not stretch.
                If IsNumeric(position) And IsNumeric(groupWidth) Then
                    ' fldWidth is an Integer, so the quotient is rounded back. Example: 400 / 3
                    ' gives 133.
                    fldWidth /= CInt(groupWidth)
                    If position = "1" Then
                        leftPos = _defLeft
                    Else
                        Dim iPos As Integer = CInt(position) - 1
                        leftPos = _defLeft + (fldWidth * iPos) + (4 * iPos)
                    End If
                End If

                ' Any column after the first goes back to the top of the previous item in the row
                ' and rewinds _nextTop, so it sits beside that item instead of below it. Labels
                ' pass _lastLblTop and controls pass _lastCtrlTop.
                If leftPos <> _defLeft Then
                    topPos = lastItmTop
                    _nextTop = topPos
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Add a field label.
    ''' </summary>
    ''' <param name="fldName">Name of the field
    ''' - name of control on form
    ''' </param>
    ''' <param name="fldLabel">Label for the field
    ''' - accessible description of control
    ''' </param>
    ''' <param name="fldRequired">Required tag
    ''' x = required
    ''' - = NOT required
    ''' </param>
    ''' <param name="grpTag">Optional grouping specifications (used for columns)
    ''' format position-total
    ''' e.g. 1-4
    ''' </param>
    ''' <remarks></remarks>
    Private Sub AddFieldLabel(ByVal fldName As String, ByVal fldLabel As String, ByVal fldRequired As String, ByVal grpTag As String)
        Dim lbl As New Label()
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim keepFullWidth As Boolean = True
        Dim leftPos As Integer = _defLeft
        Dim topPos As Integer = _nextTop

        Try
            If grpTag.Length > 0 Then Call AdjustByGroupTag(fldWidth, keepFullWidth, leftPos, topPos, grpTag, _lastLblTop)

            pnlForm.Controls.Add(lbl)
            With lbl
                .Left = leftPos
                .Top = topPos

                .BackColor = Color.Transparent
                .ForeColor = Color.Black
                .BorderStyle = BorderStyle.None
                .TextAlign = ContentAlignment.TopLeft
                .AutoSize = True

                ' Required fields have bold labels.
                If fldRequired = "x" Then
                    .Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size, FontStyle.Bold)
                Else
                    .Font = Me.pnlForm.Font
                End If

                ' "lbl" plus the field name is how buttons, collapse and the character count find
                ' this label. AccessibleDescription keeps the original text so TextBoxLostFocus
                ' can restore it after a count was shown.
                .Name = "lbl" & fldName
                .AccessibleDescription = fldLabel
                .Text = fldLabel
                .Visible = True

                ' _lastLblTop is the row top that later grouped labels return to.
                _lastLblTop = _nextTop
                _nextTop += .Height + _lblGap 'increase top placement
            End With
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add a section header.
    ''' </summary>
    ''' <param name="fldSection">Defines the section break and font.
    ''' Format = Section Text - tag
    ''' </param>
    ''' <remarks></remarks>
    Private Sub AddSectionHeader(ByVal fldSection As String)
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim sectionTxt As String = ""
        Dim isBold As Boolean = True
        Dim isItalics As Boolean = False
        Dim hasBorder As Boolean = True
        Dim sectionColor As String = "g"
        Dim leftRight As String = ""
        Dim sectionInfo As String = ""

        Try
            If fldSection.Length > 0 Then
                Dim lbl As New Label()
                pnlForm.Controls.Add(lbl)

                ' The section text may end in "-@" followed by a code. Character 1 is b for bold
                ' or i for italics, character 2 is y for a border, character 3 is the colour
                ' letter, and an optional character 4 is l or r for alignment. Example:
                ' "Details-@nnbl" gives plain text, no border, blue with white text, left-aligned.
                ' Without "-@" the header is bold, bordered, light grey and centred. The code
                ' needs at least three characters after @.
                If fldSection.Contains("-@") Then
                    sectionTxt = fldSection.Substring(0, fldSection.IndexOf("-@"))
                    sectionInfo = fldSection.Substring(fldSection.IndexOf("@") + 1)
                    isBold = (sectionInfo.Substring(0, 1) = "b")
                    isItalics = (sectionInfo.Substring(0, 1) = "i")
                    hasBorder = (sectionInfo.Substring(1, 1) = "y")
                    sectionColor = sectionInfo.Substring(2, 1)
                    If sectionInfo.Length = 4 Then leftRight = sectionInfo.Substring(3, 1)
                Else
                    sectionTxt = fldSection
                End If

                With lbl
                    .Left = _defLeft 'returns to left hand
                    .Top = _nextTop
                    .Text = sectionTxt
                    .ForeColor = Color.Black

                    If _allowControlStretch Then
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    Else
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    End If

                    If hasBorder Then
                        .BorderStyle = BorderStyle.FixedSingle
                    Else
                        .BorderStyle = BorderStyle.None
                    End If
                    .AutoSize = False
                    ' Fixed to the usable width when created. Stretching afterwards comes only
                    ' from the anchor.
                    .Width = fldWidth
                    Select Case sectionColor.ToLower
                        Case "t"
                            .BackColor = Color.Transparent
                        Case "w"
                            .BackColor = Color.White
                        Case "y"
                            .BackColor = Color.Yellow
                        Case "r"
                            .BackColor = Color.Red
                        Case "o"
                            .BackColor = Color.Orange
                        Case "b"
                            .BackColor = Color.Blue
                            .ForeColor = Color.White
                        Case "n"
                            .BackColor = Color.Green
                            .ForeColor = Color.White
                        Case "p"
                            .BackColor = Color.Purple
                            .ForeColor = Color.White
                        Case Else
                            .BackColor = Color.LightGray
                    End Select

                    If isBold Then
                        If isItalics Then
                            .Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size, FontStyle.Bold Or FontStyle.Italic)
                        Else
                            .Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size, FontStyle.Bold)
                        End If
                    Else
                        If isItalics Then
                            .Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size, FontStyle.Italic)
                        Else
                            .Font = Me.pnlForm.Font
                        End If
                    End If

                    Select Case leftRight
                        Case "l"
                            .TextAlign = ContentAlignment.MiddleLeft
                        Case "r"
                            .TextAlign = ContentAlignment.MiddleRight
                        Case Else
                            .TextAlign = ContentAlignment.MiddleCenter
                    End Select
                    .Visible = True

                    _nextTop += .Height + _lblGap 'increase top placement
                End With
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add an action button at the top of this field.
    ''' </summary>
    ''' <param name="fldButtons">Buttons specified for this control.
    ''' Multiple buttons are separated by semicolons.
    ''' </param>
    ''' <param name="fldName">Name of the field
    ''' - name of control on form
    ''' </param>
    ''' <param name="hasCollExpBtns">TRUE if this button has the collapse/expand buttons; FALSE if not</param>
    ''' <remarks></remarks>
    Private Sub AddButtons(ByVal fldButtons As String, ByVal fldName As String, ByVal hasCollExpBtns As Boolean)
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)

        Try
            If fldButtons.Length > 0 Then
                Dim btnLeft As Integer = _defLeftBtn 'always start at full left position

                Dim ctrl As Control = FindMyControl("lbl" & fldName)
                If ctrl IsNot Nothing Then
                    ' Custom buttons go on the label's row. _nextTop is taken from the label's top
                    ' plus 2, then the label is pushed down 8 px. Example: label at 100 gives
                    ' buttons at 102 and the label at 108. RestackButtons depends on this offset
                    ' when it uses label top minus 6.
                    _nextTop = ctrl.Top + 2
                    ctrl.Top += 8

                    ' Later grouped labels align with the moved label.
                    _lastLblTop = ctrl.Top
                End If

                Dim lines() As String = Nothing
                Dim buttonWidth As Integer = 0
                Dim buttonHeight As Integer = _btnSize
                Dim fontToUse As Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size - 1, FontStyle.Regular)
                Dim ctr As Integer = 0

                'identify maximum button width
                If fldButtons.Contains(";") Then
                    lines = fldButtons.Split(";")
                Else
                    ReDim lines(0)
                    lines(0) = fldButtons
                End If

                For ctr = 0 To lines.GetUpperBound(0)
                    ' All buttons of one field share one width: the widest caption plus 10. The
                    ' caption is measured in the panel font, while the buttons use a font 1 pt
                    ' smaller.
                    Dim sz As Size = TextRenderer.MeasureText(lines(ctr), Me.pnlForm.Font)
                    If sz.Width > buttonWidth Then buttonWidth = sz.Width
                Next
                buttonWidth += 10

                'set start of button position
                For ctr = 0 To lines.GetUpperBound(0)
                    ' A new row starts when left + width + 6 passes the usable width. When the
                    ' field has the expand/collapse pair, 56 px more are reserved for it. Wrapped
                    ' rows restart at _defLeftBtn, 28 px lower (24 + 4).
                    Dim btnTotalWidth As Integer = btnLeft + buttonWidth + 6
                    If hasCollExpBtns Then btnTotalWidth += 56
                    If btnTotalWidth > fldWidth Then
                        btnLeft = _defLeftBtn
                        _nextTop += _btnSize + 4
                    End If

                    Dim btn As New Button()
                    pnlForm.Controls.Add(btn)
                    With btn
                        ' Buttons are named field_index. ButtonClick strips everything after the
                        ' last underscore to recover the field name, and RestackButtons finds
                        ' buttons by these names. Indexes must stay 0 to n-1 in caption order.
                        .Name = fldName & "_" & ctr.ToString
                        .Top = _nextTop
                        .Left = btnLeft
                        .Text = lines(ctr)
                        .Font = fontToUse
                        .Height = buttonHeight
                        .Width = buttonWidth
                        .FlatStyle = FlatStyle.Flat
                        .TabIndex = _tabCtr
                        _tabCtr += 1
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                        AddHandler btn.Click, AddressOf ButtonClick
                        .Visible = True
                    End With

                    'increase left placement
                    btnLeft += buttonWidth + 4
                Next

                lines = Nothing
                ' Advances past the last button row.
                _nextTop += buttonHeight + _lblGap 'increase top placement past buttons made
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Add a CheckBox.
    ''' </summary>
    ''' <param name="fldName">Name of the field
    ''' - name of control on form
    ''' </param>
    ''' <param name="fldLabel">Label (real text) for the field
    ''' - accessible description of control
    ''' </param>
    ''' <param name="fldType">Type of DB field for field.
    ''' </param>
    ''' <param name="fldRequired">Required tag
    ''' x = required
    ''' - = NOT required
    ''' </param>
    ''' <param name="fldButtons">Buttons to add to this control</param>
    ''' <param name="ctrlType">useless for checkbox at this time</param>
    ''' <param name="ctrlWidth">Width of control</param>
    ''' <param name="grpTag">Optional grouping specifications (used for columns)
    ''' format position-total
    ''' e.g. 1-4
    ''' </param>
    ''' <remarks></remarks>
    Private Sub AddCheckBox(ByVal fldName As String, ByVal fldLabel As String, ByVal fldType As String, ByVal fldRequired As String,
                            ByVal fldButtons As String, ByVal ctrlType As String, ByVal ctrlWidth As String, ByVal grpTag As String)
        Dim ctrl As New CheckBox()
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim keepFullWidth As Boolean = True
        Dim lineHeight As Integer = 0
        Dim labelWidth As Integer = 0
        Dim leftPos As Integer = _defLeft
        Dim topPos As Integer = _nextTop

        Try
            ' The width is a fraction of the usable width. "0.5" turns 400 into 200 and turns off
            ' stretching. Only exactly 1 keeps full width. The other Add routines use the same
            ' rule.
            If ctrlWidth.Length > 0 Then
                If IsNumeric(ctrlWidth) Then
                    keepFullWidth = (CDbl(ctrlWidth) = 1)
                    fldWidth *= CDbl(ctrlWidth)
                End If
            End If
            If grpTag.Length > 0 Then Call AdjustByGroupTag(fldWidth, keepFullWidth, leftPos, topPos, grpTag, _lastCtrlTop)

            'calculate label width before creating the label
            labelWidth = TextRenderer.MeasureText(fldLabel, Me.pnlForm.Font).Width

            pnlForm.Controls.Add(ctrl)
            With ctrl
                lineHeight = ctrl.Height

                ' Long text wraps. Lines are counted by adding words until the measured width
                ' passes fldWidth, and the height becomes the single-line height times the line
                ' count. A label that needs 3 lines gets 3 × the base height.
                If labelWidth > fldWidth Then
                    .AutoSize = False
                    Dim baseHeight As Integer = .Height

                    'increase height of checkbox as needed to show label
                    Dim ctr As Integer = 1
                    Dim words As String() = fldLabel.Split(" ")
                    Dim testLabel As String = ""
                    For w As Integer = 0 To words.GetUpperBound(0)
                        testLabel &= " " & words(w)
                        Dim testWidth As Integer = TextRenderer.MeasureText(testLabel, Me.pnlForm.Font).Width
                        If testWidth > fldWidth Then
                            testLabel = words(w)
                            ctr += 1
                        End If
                    Next

                    fldLabel = String.Join(" ", words)
                    words = Nothing

                    .Height = baseHeight * ctr
                    If lineHeight < .Height Then lineHeight = .Height
                Else
                    .AutoSize = True
                End If

                .Name = fldName
                .AccessibleName = ctrlType
                .AccessibleDescription = fldRequired
                .BackColor = Color.Transparent
                .ForeColor = Color.Black
                If fldRequired = "x" Then
                    .Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size, FontStyle.Bold)
                Else
                    .Font = Me.pnlForm.Font
                End If
                .Text = fldLabel
                .Top = topPos + 2
                .Left = leftPos + 3
                .TabStop = True
                .TabIndex = _tabCtr
                _tabCtr += 1
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                .Visible = True

                _lastCtrlTop = _nextTop
                _nextTop += .Height + _rowGap
            End With

            ' CheckedChanged also fires when SetFieldValue sets Checked, so loading a record can
            ' raise _FieldValueChanged for check boxes.
            AddHandler ctrl.CheckedChanged, AddressOf FieldValueChanged

            ' A check box has no separate label, so AddButtons finds none and places the buttons
            ' on the row below the check box. The extra 8 px then clears that button row.
            If fldButtons.Length > 0 Then
                Call AddButtons(fldButtons, fldName, False)
                _nextTop += 8 'increases the top placement past buttons made
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add a checklist box.
    ''' </summary>
    ''' <param name="fldName">Name of the field
    ''' - name of control on form
    ''' </param>
    ''' <param name="fldLabel">Label (real text) for the field
    ''' - accessible description of control
    ''' </param>
    ''' <param name="fldType">Type of DB field for field.
    ''' </param>
    ''' <param name="fldRequired">Required tag
    ''' x = required
    ''' - = NOT required
    ''' </param>
    ''' <param name="fldButtons">Buttons to add to this control</param>
    ''' <param name="ctrlType">control type
    ''' chklst = base (leave sorted)
    ''' chklst-ns = do not sort the list (e.g. numbers)
    ''' </param>
    ''' <param name="ctrlWidth">Width of control</param>
    ''' <param name="grpTag">Optional grouping specifications (used for columns)
    ''' format position-total
    ''' e.g. 1-4
    ''' </param>
    ''' <remarks></remarks>
    Private Sub AddCheckedListbox(ByVal fldName As String, ByVal fldLabel As String, ByVal fldType As String, ByVal fldRequired As String,
                                  ByVal fldButtons As String, ByVal ctrlType As String, ByVal ctrlWidth As String, ByVal grpTag As String)
        Dim ctrl As New CheckedListBox()
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim keepFullWidth As Boolean = True
        Dim hasCollExpBtns As Boolean = False
        Dim leftPos As Integer = _defLeft
        Dim topPos As Integer = _nextTop

        Try
            If ctrlWidth.Length > 0 Then
                If IsNumeric(ctrlWidth) Then
                    keepFullWidth = (CDbl(ctrlWidth) = 1)
                    fldWidth *= CDbl(ctrlWidth)
                End If
            End If
            ' The expand/collapse pair is added before the custom buttons. Passing its result
            ' makes AddButtons reserve 56 px for it on the shared row.
            hasCollExpBtns = AddExpandCollapseBtns(fldName, (fldButtons.Length > 0))

            If fldButtons.Length > 0 Then Call AddButtons(fldButtons, fldName, hasCollExpBtns)

            ' Re-read because the button calls above moved _nextTop below the button row.
            topPos = _nextTop
            If grpTag.Length > 0 Then Call AdjustByGroupTag(fldWidth, keepFullWidth, leftPos, topPos, grpTag, _lastCtrlTop)

            pnlForm.Controls.Add(ctrl)
            With ctrl
                .CheckOnClick = True
                .Sorted = True
                ' "-ns" is removed before the row count is read, so "chklst-ns-5" gives 5 rows.
                If ctrlType.Contains("-ns") Then 'allows us to say don't sort the items
                    .Sorted = False
                    ctrlType = ctrlType.Replace("-ns", "")
                End If

                .Name = fldName

                Dim itemHeight As Integer = 24
                Dim totalItems As Integer = 3

                If ctrlType.Contains("-") Then
                    Dim tmpNum As String = ctrlType.Substring(ctrlType.IndexOf("-") + 1)
                    If IsNumeric(tmpNum) Then totalItems = CInt(tmpNum)
                End If

                ' Defaults to 3 rows of 24 px, 72 px. "chklst-5" gives 120 px.
                .Height = itemHeight * totalItems
                ' Tag keeps the full height. ExpandCollapseField restores it after a collapse and
                ' resizes only when the Tag is a positive number.
                .Tag = .Height
                .Width = fldWidth
                .Top = topPos
                .Left = leftPos
                .TabStop = True
                .TabIndex = _tabCtr
                _tabCtr += 1
                .ForeColor = Color.Black
                .BackColor = Color.White

                If keepFullWidth And _allowControlStretch Then
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                Else
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                End If

                .BringToFront()
                .Visible = True

                _lastCtrlTop = _nextTop
                _nextTop += .Height + _rowGap
            End With

            AddHandler ctrl.ItemCheck, AddressOf FieldValueChanged
            AddHandler ctrl.KeyUp, AddressOf EnterToTabForward

        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add a combo box.
    ''' </summary>
    ''' <param name="fldName">Name of the field
    ''' - name of control on form
    ''' </param>
    ''' <param name="fldLabel">Label (real text) for the field
    ''' - accessible description of control
    ''' </param>
    ''' <param name="fldType">Type of DB field for field.
    ''' </param>
    ''' <param name="fldRequired">Required tag
    ''' x = required
    ''' - = NOT required
    ''' </param>
    ''' <param name="fldButtons">Buttons to add to this control</param>
    ''' <param name="ctrlType">control type
    ''' cbo = base (leave sorted)
    ''' cbo-ns = do not sort the list (e.g. numbers)
    ''' </param>
    ''' <param name="ctrlWidth">Width of control</param>
    ''' <param name="grpTag">Optional grouping specifications (used for columns)
    ''' format position-total
    ''' e.g. 1-4
    ''' </param>
    ''' <remarks></remarks>
    Private Sub AddComboBox(ByVal fldName As String, ByVal fldLabel As String, ByVal fldType As String, ByVal fldRequired As String,
                            ByVal fldButtons As String, ByVal ctrlType As String, ByVal ctrlWidth As String, ByVal grpTag As String)
        Dim ctrl As New ComboBox()
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim keepFullWidth As Boolean = True
        Dim leftPos As Integer = _defLeft
        Dim topPos As Integer = _nextTop

        Try
            If ctrlWidth.Length > 0 Then
                If IsNumeric(ctrlWidth) Then
                    keepFullWidth = (CDbl(ctrlWidth) = 1)
                    fldWidth *= CDbl(ctrlWidth)
                End If
            End If
            If fldButtons.Length > 0 Then Call AddButtons(fldButtons, fldName, False)

            topPos = _nextTop
            If grpTag.Length > 0 Then Call AdjustByGroupTag(fldWidth, keepFullWidth, leftPos, topPos, grpTag, _lastCtrlTop)

            pnlForm.Controls.Add(ctrl)
            With ctrl
                .Name = fldName
                ' DropDownList lets the user pick only listed items.
                .DropDownStyle = ComboBoxStyle.DropDownList
                .AutoCompleteSource = AutoCompleteSource.ListItems
                .AutoCompleteMode = AutoCompleteMode.Suggest
                .ContextMenu = _blankContextMenu
                .AccessibleName = ctrlType
                .AccessibleDescription = fldRequired
                .BackColor = Color.White
                .ForeColor = Color.Black
                .FlatStyle = FlatStyle.Standard
                .DropDownStyle = ComboBoxStyle.DropDownList
                .AutoCompleteSource = AutoCompleteSource.ListItems
                .AutoCompleteMode = AutoCompleteMode.Suggest
                .ContextMenu = _blankContextMenu

                .Sorted = True
                If ctrlType.Contains("-ns") Then .Sorted = False

                .Width = fldWidth
                .Top = topPos
                .Left = leftPos
                .TabStop = True
                .TabIndex = _tabCtr
                _tabCtr += 1

                If keepFullWidth And _allowControlStretch Then
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                Else
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                End If

                .BringToFront()
                .Visible = True

                _lastCtrlTop = _nextTop
                _nextTop += .Height + _rowGap
            End With

            ' Two KeyPress handlers run: ComboBoxKeyPress for first-letter search and
            ' EnterToTabForwardKillBeep for the Enter key.
            AddHandler ctrl.KeyPress, AddressOf ComboBoxKeyPress
            AddHandler ctrl.MouseWheel, AddressOf ComboBoxPreventScroll
            AddHandler ctrl.SelectedValueChanged, AddressOf FieldValueChanged
            AddHandler ctrl.KeyPress, AddressOf EnterToTabForwardKillBeep
            AddHandler ctrl.KeyUp, AddressOf EnterToTabForward
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add an image field control.
    ''' </summary>
    ''' <param name="fldName">Name of the field
    ''' - name of control on form
    ''' </param>
    ''' <param name="fldLabel">Label (real text) for the field</param>
    ''' <param name="fldType">Type of DB field for field.</param>
    ''' <param name="fldRequired">Required tag
    ''' x = required
    ''' - = NOT required
    ''' </param>
    ''' <param name="fldButtons">Buttons to add to this control</param>
    ''' <param name="ctrlType">control type
    ''' image = base height
    ''' image-n = height of n rows
    ''' </param>
    ''' <param name="ctrlWidth">Width of control</param>
    ''' <param name="grpTag">Optional grouping specifications (used for columns)
    ''' format position-total
    ''' e.g. 1-4
    ''' </param>
    ''' <remarks></remarks>
    Private Sub AddImageFieldControl(ByVal fldName As String, ByVal fldLabel As String, ByVal fldType As String, ByVal fldRequired As String,
                                     ByVal fldButtons As String, ByVal ctrlType As String, ByVal ctrlWidth As String, ByVal grpTag As String)
        Dim ctrl As New ctrlImage()
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim keepFullWidth As Boolean = True
        Dim hasCollExpBtns As Boolean = False
        Dim leftPos As Integer = _defLeft
        Dim topPos As Integer = _nextTop

        Try
            If ctrlWidth.Length > 0 Then
                If IsNumeric(ctrlWidth) Then
                    keepFullWidth = (CDbl(ctrlWidth) = 1)
                    fldWidth *= CDbl(ctrlWidth)
                End If
            End If
            hasCollExpBtns = AddExpandCollapseBtns(fldName, (fldButtons.Length > 0))
            If fldButtons.Length > 0 Then Call AddButtons(fldButtons, fldName, hasCollExpBtns)

            topPos = _nextTop
            If grpTag.Length > 0 Then Call AdjustByGroupTag(fldWidth, keepFullWidth, leftPos, topPos, grpTag, _lastCtrlTop)

            pnlForm.Controls.Add(ctrl)
            With ctrl
                .Name = fldName

                Dim itemHeight As Integer = 24
                ' Defaults to 6 rows of 24 px, 144 px. "image-4" gives 96 px.
                Dim totalItems As Integer = 6

                If ctrlType.Contains("-") Then
                    Dim tmpNum As String = ctrlType.Substring(ctrlType.IndexOf("-") + 1)
                    If IsNumeric(tmpNum) Then totalItems = CInt(tmpNum)
                End If

                .Height = itemHeight * totalItems
                .Tag = .Height
                .Width = fldWidth
                .Top = topPos
                .Left = leftPos
                .BackColor = Color.White
                .TabStop = True
                .TabIndex = _tabCtr
                _tabCtr += 1
                If keepFullWidth And _allowControlStretch Then
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                Else
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                End If

                .BringToFront()
                .Visible = True

                _lastCtrlTop = _nextTop
                _nextTop += .Height + _rowGap

                AddHandler ctrl._ValueChanged, AddressOf FieldValueChanged
            End With
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add a list box.
    ''' (for some reason, I couldn't seem to get the list box function to call the events when entering data)
    ''' </summary>
    ''' <param name="fldName">Name of the field
    ''' - name of control on form
    ''' </param>
    ''' <param name="fldLabel">Label (real text) for the field
    ''' - accessible description of control
    ''' </param>
    ''' <param name="fldType">Type of DB field for field.
    ''' </param>
    ''' <param name="fldRequired">Required tag
    ''' x = required
    ''' - = NOT required
    ''' </param>
    ''' <param name="fldButtons">Buttons to add to this control
    ''' </param>
    ''' <param name="ctrlType">control type
    ''' lst = base (leave sorted)
    ''' lst-ns = do not sort the list (e.g. numbers)
    ''' </param>
    ''' <param name="ctrlWidth">Width of control</param>
    ''' <param name="grpTag">Optional grouping specifications (used for columns)
    ''' format position-total
    ''' e.g. 1-4
    ''' </param>
    ''' <remarks></remarks>
    Private Sub AddListBox(ByVal fldName As String, ByVal fldLabel As String, ByVal fldType As String, ByVal fldRequired As String,
                           ByVal fldButtons As String, ByVal ctrlType As String, ByVal ctrlWidth As String, ByVal grpTag As String)
        Dim ctrl As New ListBox()
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim keepFullWidth As Boolean = True
        Dim hasCollExpBtns As Boolean = False
        Dim leftPos As Integer = _defLeft
        Dim topPos As Integer = _nextTop

        Try
            If ctrlWidth.Length > 0 Then
                If IsNumeric(ctrlWidth) Then
                    keepFullWidth = (CDbl(ctrlWidth) = 1)
                    fldWidth *= CDbl(ctrlWidth)
                End If
            End If
            hasCollExpBtns = AddExpandCollapseBtns(fldName, (fldButtons.Length > 0))
            If fldButtons.Length > 0 Then Call AddButtons(fldButtons, fldName, hasCollExpBtns)

            topPos = _nextTop
            If grpTag.Length > 0 Then Call AdjustByGroupTag(fldWidth, keepFullWidth, leftPos, topPos, grpTag, _lastCtrlTop)

            pnlForm.Controls.Add(ctrl)
            With ctrl
                .Name = fldName
                .ContextMenu = _blankContextMenu
                .AccessibleName = ctrlType
                .AccessibleDescription = fldRequired
                .BackColor = Color.White
                .ForeColor = Color.Black

                .ContextMenu = _blankContextMenu
                .Sorted = True
                ' "-ns" is not removed here. A row count is read only when everything after the
                ' first dash is numeric. "lst-5" gives 5 × 24 = 120 px. Anything else gives 3
                ' rows, 72 px.
                If ctrlType.Contains("-ns") Then .Sorted = False

                Dim itemHeight As Integer = 24
                Dim totalItems As Integer = 3

                If ctrlType.Contains("-") Then
                    Dim tmpNum As String = ctrlType.Substring(ctrlType.IndexOf("-") + 1)
                    If IsNumeric(tmpNum) Then totalItems = CInt(tmpNum)
                End If

                .Height = itemHeight * totalItems
                .Tag = .Height
                .Width = fldWidth
                .Top = topPos
                .Left = leftPos
                .TabStop = True
                .TabIndex = _tabCtr
                _tabCtr += 1
                If keepFullWidth And _allowControlStretch Then
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                Else
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                End If

                .BringToFront()
                .Visible = True

                _lastCtrlTop = _nextTop
                _nextTop += .Height + _rowGap
            End With

            ' A list box reports its value only on double-click.
            AddHandler ctrl.DoubleClick, AddressOf FieldValueChanged
            AddHandler ctrl.KeyPress, AddressOf EnterToTabForwardKillBeep
            AddHandler ctrl.KeyUp, AddressOf EnterToTabForward
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add a text box.
    ''' </summary>
    ''' <param name="fldName">Name of the field
    ''' - name of control on form
    ''' </param>
    ''' <param name="fldLabel">Label (real text) for the field
    ''' - accessible description of control
    ''' </param>
    ''' <param name="fldType">Type of DB field for field.
    ''' </param>
    ''' <param name="fldRequired">Required tag
    ''' x = required
    ''' - = NOT required
    ''' </param>
    ''' <param name="fldButtons">Buttons to add to this control
    ''' </param>
    ''' <param name="fldLength">Maximum length of this field
    ''' </param>
    ''' <param name="ctrlType">control type
    ''' txt = plain text
    ''' -m = multiple lines (height grows with the number of m's)
    ''' -pwd = masked, -ro = read only, txt-alert / txt-script = special display
    ''' </param>
    ''' <param name="ctrlWidth">Width of control</param>
    ''' <param name="grpTag">Optional grouping specifications (used for columns)
    ''' format position-total
    ''' e.g. 1-4
    ''' </param>
    ''' <param name="formatTag">Display format of the field (url / email are underlined)</param>
    ''' <remarks></remarks>
    Private Sub AddTextBox(ByVal fldName As String, ByVal fldLabel As String, ByVal fldType As String, ByVal fldRequired As String,
                           ByVal fldButtons As String, ByVal fldLength As String, ByVal ctrlType As String, ByVal ctrlWidth As String,
                           ByVal grpTag As String, ByVal formatTag As String)
        Dim ctrl As New TextBox()
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim keepFullWidth As Boolean = True
        Dim txtHeight As Integer = 0
        Dim hasCollExpBtns As Boolean = False
        Dim isPassword As Boolean = False
        Dim isReadOnly As Boolean = False
        Dim leftPos As Integer = _defLeft
        Dim topPos As Integer = _nextTop

        Try
            If ctrlWidth.Length > 0 Then
                If IsNumeric(ctrlWidth) Then
                    keepFullWidth = (CDbl(ctrlWidth) = 1)
                    fldWidth *= CDbl(ctrlWidth)
                End If
            End If

            ' Only multi-line types ("-m") get the expand/collapse pair.
            If ctrlType.Contains("-m") Then hasCollExpBtns = AddExpandCollapseBtns(fldName, (fldButtons.Length > 0))
            If fldButtons.Length > 0 Then Call AddButtons(fldButtons, fldName, hasCollExpBtns)

            topPos = _nextTop
            If grpTag.Length > 0 Then Call AdjustByGroupTag(fldWidth, keepFullWidth, leftPos, topPos, grpTag, _lastCtrlTop)

            pnlForm.Controls.Add(ctrl)
            With ctrl
                txtHeight = ctrl.Height

                ' The -pwd and -ro flags are removed before the m count, so the stored
                ' AccessibleName never contains them.
                If ctrlType.Contains("-pwd") Then 'allows us to say mask this field
                    isPassword = True
                    ctrlType = ctrlType.Replace("-pwd", "")
                    .PasswordChar = "*"
                End If
                If ctrlType.Contains("-ro") Then 'allows us to say make this field read only
                    isReadOnly = True
                    ctrlType = ctrlType.Replace("-ro", "")
                End If

                If ctrlType.Contains("-m") Then
                    Dim tmpType As String = ctrlType.Replace("txt-", "")
                    tmpType = tmpType.Replace("script-", "")
                    tmpType = tmpType.Replace("alert-", "")

                    ' The number of m's plus one multiplies the base height. Example: "txt-mm-ro"
                    ' becomes "txt-mm" after the flag removal above, then "mm", which gives 3 ×
                    ' base. The height is applied only for TEXT fields.
                    Dim iHt As Integer = tmpType.Length + 1
                    txtHeight *= iHt
                End If

                .ShortcutsEnabled = True
                .ContextMenu = _blankContextMenu
                ' TEXT fields wrap and take Enter as a newline, so they get no Enter-to-tab
                ' handlers. WordWrap is also what ExpandCollapseField checks before resizing.
                If fldType = "TEXT" Then
                    .ScrollBars = ScrollBars.Vertical
                    .WordWrap = True
                    .Multiline = True
                    .AcceptsTab = False
                    .AcceptsReturn = True
                    .Height = txtHeight
                Else
                    .AcceptsReturn = False
                    ' A multiline box ignores PasswordChar, so a password field stays single-line.
                    .Multiline = Not isPassword
                    .AcceptsTab = False
                    .WordWrap = False
                    ' The length limit and the remaining-count handlers are added only for a
                    ' positive numeric length.
                    If fldLength.Length > 0 Then
                        If IsNumeric(fldLength) Then
                            If CInt(fldLength) > 0 Then
                                If isPassword Then
                                    ' A password field's length limit is a third of the defined
                                    ' length. Example: "30" gives MaxLength 10.
                                    fldLength /= 3
                                End If
                                .MaxLength = CInt(fldLength)
                                ' After the key, so the count is current and Delete or the arrows
                                ' still work in a full box.
                                AddHandler ctrl.KeyUp, AddressOf TextBoxKeyDown
                                AddHandler ctrl.Leave, AddressOf TextBoxLostFocus
                            End If
                        End If
                    End If

                    AddHandler ctrl.KeyPress, AddressOf EnterToTabForwardKillBeep
                    AddHandler ctrl.KeyUp, AddressOf EnterToTabForward
                End If

                .Name = fldName
                .AccessibleName = ctrlType
                .AccessibleDescription = fldRequired
                ' Tag must hold the final height for ExpandCollapseField, so it is set after the
                ' height was applied above.
                .Tag = .Height
                .Width = fldWidth
                .Top = topPos
                .Left = leftPos
                .TabIndex = _tabCtr
                _tabCtr += 1
                If keepFullWidth And _allowControlStretch Then
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                Else
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                End If

                ' Double-click opens a helper by field type: calculator for numbers, which are
                ' right-aligned, calendar for dates, and the text editor for everything else.
                Select Case fldType
                    Case mData.FLDTYPE_INT, mData.FLDTYPE_BIGINT, mData.FLDTYPE_NUMERIC
                        .TextAlign = HorizontalAlignment.Right
                        AddHandler ctrl.DoubleClick, AddressOf OpenCalculator
                    Case mData.FLDTYPE_DATE
                        .TextAlign = HorizontalAlignment.Left
                        AddHandler ctrl.DoubleClick, AddressOf OpenCalendar
                    Case Else
                        .TextAlign = HorizontalAlignment.Left
                        AddHandler ctrl.DoubleClick, AddressOf OpenTextEditor
                End Select

                .BorderStyle = BorderStyle.Fixed3D
                .Font = Me.pnlForm.Font
                .ReadOnly = isReadOnly
                If .ReadOnly Then
                    .BackColor = Color.WhiteSmoke
                Else
                    .BackColor = Color.White
                End If

                ' Alert and script styles take precedence. The url/email underline applies only
                ' when neither is set.
                If ctrlType = "txt-alert" Or ctrlType.Contains("txt-alert") Then
                    .ForeColor = Color.Red
                    .Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size, FontStyle.Bold)
                ElseIf ctrlType = "txt-script" Or ctrlType.Contains("txt-script") Then
                    .ForeColor = Color.DarkBlue
                    .Font = New Font("Courier New", Me.pnlForm.Font.Size, FontStyle.Regular)
                Else
                    If formatTag.ToLower = "url" Or formatTag.ToLower = "email" Then
                        .ForeColor = Color.MediumBlue
                        .Font = New Font(Me.pnlForm.Font.Name, Me.pnlForm.Font.Size, FontStyle.Underline)
                    Else
                        .ForeColor = Color.Black
                    End If
                End If

                .Visible = True

                ' Text boxes report their value when focus leaves them.
                AddHandler ctrl.LostFocus, AddressOf FieldValueChanged

                _lastCtrlTop = _nextTop
                _nextTop += .Height + _rowGap
            End With
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add expand collapse buttons on the same line as the label, control
    ''' </summary>
    ''' <param name="fldName">Name of field and accepting control (ctrlForm)</param>
    ''' <param name="hasCustomButtons">Tells us if this control has additional custom buttons</param>
    ''' <returns>True if added, False if not</returns>
    ''' <remarks></remarks>
    Private Function AddExpandCollapseBtns(ByVal fldName As String, ByVal hasCustomButtons As Boolean) As Boolean
        Dim success As Boolean = False
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)

        Try
            ' A format of "x" opts the field out of the expand/collapse pair.
            Dim fldFormat As String = FieldFormat(fldName)

            'no prompt, no expand/collapse buttons
            If fldFormat = "x" Then GoTo ExitFunction

            Dim ctrl As Control = FindMyControl("lbl" & fldName)

            ' Without a label no pair is added and False is returned, so AddButtons reserves no
            ' space for it.
            If ctrl IsNot Nothing Then
                _nextTop = ctrl.Top + 2

                ' The label is nudged down here only when no custom buttons follow. Otherwise
                ' AddButtons nudges it, so the label moves by 8 px exactly once.
                If hasCustomButtons = False Then
                    ctrl.Top += 8
                End If

                Dim topPos As Integer = _nextTop
                ' The pair sits at the right end of the usable width. Two 24 px buttons with a 4
                ' px gap need 52 px. Example: usable width 400 puts expand at 348 and collapse at
                ' 376, ending at 400.
                Dim leftPos As Integer = fldWidth - 52
                Dim btnHeight As Integer = _btnSize

                Dim btnDown As New Button()
                pnlForm.Controls.Add(btnDown)
                With btnDown
                    ' Names end in _E and _C, and Tag holds the bare field name, so the click
                    ' handlers do not parse names. ExpandCollapseField finds the buttons by these
                    ' names.
                    .Name = fldName & "_E"
                    .Tag = fldName
                    .Height = btnHeight
                    .Width = btnHeight
                    .Top = topPos
                    .Left = leftPos
                    leftPos += .Width + 4
                    .Text = ""
                    ' The arrow images are taken from the hidden picture boxes on the control.
                    .BackgroundImage = Me.picArrowDown.BackgroundImage
                    .BackgroundImageLayout = ImageLayout.Zoom
                    .TabStop = False
                    ' Anchored right when stretching, so the pair follows the right edge as the
                    ' width changes.
                    If _allowControlStretch Then
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Right
                    Else
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    End If

                    AddHandler btnDown.Click, AddressOf ButtonClickExpand
                    .Visible = True
                End With

                Dim btnUp As New Button()
                pnlForm.Controls.Add(btnUp)
                With btnUp
                    .Name = fldName & "_C"
                    .Tag = fldName
                    .Top = topPos
                    .Height = btnHeight
                    .Width = btnHeight
                    .Left = leftPos
                    leftPos += .Width + 8
                    .Text = ""
                    .BackgroundImage = Me.picArrowUp.BackgroundImage
                    .BackgroundImageLayout = ImageLayout.Zoom
                    .TabStop = False
                    If _allowControlStretch Then
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Right
                    Else
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    End If

                    AddHandler btnUp.Click, AddressOf ButtonClickCollapse
                    .Visible = True
                End With

                'add this field to the collapse field list
                If _collapseFlds.Contains(fldName) = False Then _collapseFlds.Add(fldName)

                ' If custom buttons follow, AddButtons resets _nextTop to the same label row, so
                ' the custom buttons share the row with this pair.
                _nextTop += btnHeight + _lblGap 'increase top placement past buttons made
                success = True
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try

ExitFunction:
        Return success
    End Function

    ''' <summary>
    ''' Collapse the control.
    ''' </summary>
    ''' <param name="sender">button clicked</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonClickCollapse(sender As System.Object, e As System.EventArgs)
        On Error Resume Next

        Dim btn As Button = CType(sender, Button)
        If btn.Tag IsNot Nothing Then
            Dim fieldName As String = btn.Tag.ToString
            Call ExpandCollapseField(fieldName, True)
        End If
    End Sub

    ''' <summary>
    ''' Expand the control.
    ''' </summary>
    ''' <param name="sender">button clicked</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonClickExpand(sender As System.Object, e As System.EventArgs)
        On Error Resume Next

        Dim btn As Button = CType(sender, Button)
        If btn.Tag IsNot Nothing Then
            Dim fieldName As String = btn.Tag.ToString
            Call ExpandCollapseField(fieldName, False)
        End If
    End Sub

    ''' <summary>
    ''' Expand / collapse this textbox based on the incoming request.
    ''' </summary>
    ''' <param name="fldName">name of the control to expand / collapse</param>
    ''' <param name="collapseIt">TRUE = collapse / FALSE = expand</param>
    ''' <remarks></remarks>
    Friend Sub ExpandCollapseField(ByVal fldName As String, ByVal collapseIt As Boolean)
        Dim tagHeight As Integer = 0
        Dim collapseHeight As Integer = _collapseHeight
        Dim ctrHeightChange As Integer = 0
        Dim oTop As Integer = 0
        Dim oHeight As Integer = 0
        Dim ctr As Integer = 0

        Try
            Dim ctrl As Control = FindMyControl(fldName)
            If ctrl IsNot Nothing Then
                If ctrl.Tag IsNot Nothing Then
                    ' A control without a positive numeric Tag is not resized, but its two buttons
                    ' are still toggled.
                    If IsNumeric(ctrl.Tag) Then tagHeight = CInt(ctrl.Tag)
                End If

                If tagHeight > 0 Then
                    oTop = ctrl.Top
                    oHeight = ctrl.Height

                    If TypeOf (ctrl) Is TextBox Then
                        Dim txtBox As TextBox = CType(ctrl, TextBox)
                        If txtBox IsNot Nothing Then
                            ' Only word-wrapping text boxes resize. Only TEXT fields set WordWrap,
                            ' so other text boxes keep their height.
                            If txtBox.WordWrap Then
                                If collapseIt Then txtBox.Height = collapseHeight Else txtBox.Height = tagHeight
                            End If
                        End If
                    ElseIf TypeOf (ctrl) Is CheckedListBox Then
                        If collapseIt Then ctrl.Height = collapseHeight Else ctrl.Height = tagHeight
                    ElseIf TypeOf (ctrl) Is ListBox Then
                        If collapseIt Then ctrl.Height = collapseHeight Else ctrl.Height = tagHeight
                    ElseIf TypeOf (ctrl) Is ctrlImage Then
                        If collapseIt Then ctrl.Height = collapseHeight Else ctrl.Height = tagHeight
                    Else
                        'not a textbox, checkedListbox, listbox, ctrlImage, nothing to do
                        Exit Sub
                    End If

                    ctrHeightChange = ctrl.Height - oHeight

                    'adjust controls below this one
                    Dim startTop As Integer = 0
                    ' Only controls whose top lies below this control's top plus its smaller
                    ' height move. Labels and buttons above it or on its row stay put. Example: a
                    ' list at top 200 collapsing to 4 px moves everything with a top above 204.
                    If ctrl.Height = collapseHeight Then
                        startTop = ctrl.Top + collapseHeight
                    Else
                        startTop = ctrl.Top + oHeight
                    End If

                    For Each ocollapseCtrl As Control In pnlForm.Controls
                        If ocollapseCtrl.Top > startTop Then
                            ocollapseCtrl.Top += ctrHeightChange
                        End If
                    Next

                    pnlForm.Refresh()
                End If

                ' The button for the current state is disabled: collapse while collapsed, expand
                ' while expanded.
                Dim btnCollapse As Control = FindMyControl(fldName & "_C")
                btnCollapse.Enabled = Not collapseIt

                Dim btnExpand As Control = FindMyControl(fldName & "_E")
                btnExpand.Enabled = collapseIt
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add items into a list control that were passed in as an array.
    ''' </summary>
    ''' <param name="fldName">name of control</param>
    ''' <param name="listItems">list of items</param>
    ''' <param name="addEmptyValue">TRUE to add a blank line at the start of the list / FALSE if not</param>
    ''' <remarks></remarks>
    Friend Sub FillControlList(ByVal fldName As String, ByVal listItems() As String, Optional ByVal addEmptyValue As Boolean = True)
        Dim ctr As Integer = 0

        Try
            Dim ctrl As Control = FindMyControl(fldName)

            If ctrl IsNot Nothing Then
                If TypeOf (ctrl) Is ComboBox Then
                    Dim cbo As ComboBox = CType(ctrl, ComboBox)
                    If cbo IsNot Nothing Then
                        ' Existing items are cleared first, and duplicate values are skipped.
                        ' addEmptyValue applies only to combo boxes; the leading blank lets the
                        ' user leave the choice empty. Other control types are left unchanged.
                        cbo.Items.Clear()
                        If addEmptyValue Then cbo.Items.Add("")
                        For ctr = 0 To listItems.GetUpperBound(0)
                            If cbo.Items.Contains(listItems(ctr)) = False Then cbo.Items.Add(listItems(ctr))
                        Next
                    End If
                ElseIf TypeOf (ctrl) Is CheckedListBox Then
                    Dim chklst As CheckedListBox = CType(ctrl, CheckedListBox)
                    If chklst IsNot Nothing Then
                        chklst.Items.Clear()
                        For ctr = 0 To listItems.GetUpperBound(0)
                            If chklst.Items.Contains(listItems(ctr)) = False Then chklst.Items.Add(listItems(ctr))
                        Next
                    End If
                ElseIf TypeOf (ctrl) Is ListBox Then
                    Dim lst As ListBox = CType(ctrl, ListBox)
                    If lst IsNot Nothing Then
                        lst.Items.Clear()
                        For ctr = 0 To listItems.GetUpperBound(0)
                            If lst.Items.Contains(listItems(ctr)) = False Then lst.Items.Add(listItems(ctr))
                        Next
                    End If
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full list box for a listbox, combo box or checkedList.
    ''' </summary>
    ''' <param name="fldName">name of the control</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ReadAllControlListItems(ByVal fldName As String) As String()
        Dim retList() As String = Nothing
        Dim ctr As Integer = 0

        Try
            Dim ctrl As Control = FindMyControl(fldName)

            If ctrl IsNot Nothing Then
                ' For a checked list only the checked items are returned, or a single "" when none
                ' are checked. A plain list or combo box returns all its items. Returns Nothing when
                ' no control has this name.
                If TypeOf (ctrl) Is CheckedListBox Then
                    Dim chklst As CheckedListBox = CType(ctrl, CheckedListBox)
                    If chklst IsNot Nothing Then
                        If chklst.CheckedItems.Count > 0 Then
                            ReDim retList(chklst.CheckedItems.Count - 1)
                            For ctr = 0 To chklst.CheckedItems.Count - 1
                                retList(ctr) = chklst.CheckedItems(ctr).ToString
                            Next
                        Else
                            ReDim retList(0)
                            retList(0) = ""
                        End If
                    End If
                ElseIf TypeOf (ctrl) Is ListBox Or TypeOf (ctrl) Is ComboBox Then
                    Dim lstItems As IList = If(TypeOf (ctrl) Is ComboBox, CType(ctrl, ComboBox).Items, CType(ctrl, ListBox).Items)
                    ReDim retList(lstItems.Count - 1)
                    For ctr = 0 To lstItems.Count - 1
                        retList(ctr) = lstItems(ctr).ToString
                    Next
                Else
                    'not a list control
                    ReDim retList(0)
                    retList(0) = ""
                End If
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try

        Return retList
    End Function

    ''' <summary>
    ''' Delete an item from a list control.
    ''' </summary>
    ''' <param name="fldName">name of list control to delete item from</param>
    ''' <param name="valueToDelete">item value to delete</param>
    ''' <remarks></remarks>
    Friend Sub DeleteControlListItem(ByVal fldName As String, ByVal valueToDelete As String)
        Try
            Dim ctrl As Control = FindMyControl(fldName)

            If ctrl IsNot Nothing Then
                If TypeOf (ctrl) Is CheckedListBox Then
                    Dim chklst As CheckedListBox = CType(ctrl, CheckedListBox)
                    If chklst IsNot Nothing Then
                        ' Filling never adds duplicates, so one removal takes the value out
                        ' completely.
                        If chklst.Items.Contains(valueToDelete) Then chklst.Items.Remove(valueToDelete)
                    End If
                ElseIf TypeOf (ctrl) Is ListBox Then
                    Dim lst As ListBox = CType(ctrl, ListBox)
                    If lst IsNot Nothing Then
                        If lst.Items.Contains(valueToDelete) Then lst.Items.Remove(valueToDelete)
                    End If
                Else
                    'not a list control, nothing to delete
                End If
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A button has been clicked.
    ''' See if this button is a custom button and call the appropriate event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonClick(sender As Object, e As System.EventArgs)
        On Error Resume Next

        Dim btn As Button = CType(sender, Button)
        Dim btnName As String = btn.Name
        Dim btnText As String = btn.Text

        If btnName.Contains("_") Then
            ' Only the part after the last underscore is dropped, so field names containing
            ' underscores survive. Example: "notes_address_2" gives "notes_address".
            btnName = btnName.Substring(0, btnName.LastIndexOf("_")).Trim
        End If

        RaiseEvent _ButtonClicked(btnName, btnText)
    End Sub

    ''' <summary>
    ''' When the user presses the ENTER key, move the focus to the next control.
    ''' </summary>
    ''' <param name="sender">control where you pressed ENTER</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub EnterToTabForward(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        On Error Resume Next

        If (e.KeyCode = System.Windows.Forms.Keys.Enter) Or (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
            ' Moves to the next tab stop under the same parent and wraps from the last control to
            ' the first.
            sender.Parent.SelectNextControl(sender, True, True, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Mute the dreadful Windows-beep sound.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub EnterToTabForwardKillBeep(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        On Error Resume Next

        If (e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter)) Or _
            (e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return)) Then
            ' Marking Enter as handled stops the default beep. The focus move itself happens in
            ' KeyUp.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Get the current value for this field.
    ''' </summary>
    ''' <param name="sender">field that's been changed</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FieldValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim fldName As String = ""
        Dim fldValue As String = ""

        Try
            If TypeOf (sender) Is CheckBox Then
                Dim ctrl As CheckBox = CType(sender, CheckBox)
                fldName = ctrl.Name
                fldValue = "No"
                If ctrl.Checked Then fldValue = "Yes"
            ElseIf TypeOf (sender) Is ListBox And Not TypeOf (sender) Is CheckedListBox Then
                Dim ctrl As ListBox = CType(sender, ListBox)
                fldName = ctrl.Name
                If ctrl.SelectedIndex > -1 Then fldValue = ctrl.SelectedItem.ToString
            ElseIf TypeOf (sender) Is CheckedListBox Then
                Dim ctrl As CheckedListBox = CType(sender, CheckedListBox)
                If ctrl IsNot Nothing Then
                    fldName = ctrl.Name
                    If ctrl.CheckedItems.Count > 0 Then
                        For ctr As Integer = 0 To ctrl.CheckedItems.Count - 1
                            fldValue &= ctrl.CheckedItems(ctr).ToString & "|"
                        Next
                        fldValue = fldValue.TrimEnd("|")
                    End If
                End If
            ElseIf TypeOf (sender) Is ComboBox Then
                Dim ctrl As ComboBox = CType(sender, ComboBox)
                fldName = ctrl.Name
                fldValue = ctrl.Text
            ElseIf TypeOf (sender) Is TextBox Then
                Dim ctrl As TextBox = CType(sender, TextBox)
                fldName = ctrl.Name
                fldValue = ctrl.Text
            End If

            RaiseEvent _FieldValueChanged(fldName, fldValue)
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prevent the scroll when scrolling form from opening up the combo control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxPreventScroll(ByVal sender As Object, ByVal e As MouseEventArgs)
        On Error Resume Next

        Dim es As ComboBox = DirectCast(sender, ComboBox)
        If Not es.DroppedDown Then
            ' WinForms passes MouseWheel a HandledMouseEventArgs. Marking it handled stops the
            ' wheel from changing a closed combo's selection while the user scrolls the panel.
            DirectCast(e, HandledMouseEventArgs).Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Jump to the appropriate value in the combo box with the next key press.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        On Error Resume Next

        Dim ctrl As ComboBox = DirectCast(sender, ComboBox)
        Dim currVal As Integer = ctrl.SelectedIndex
        Dim keyAsc As Integer = Microsoft.VisualBasic.Asc(e.KeyChar)
        Dim keyChrLower As String = e.KeyChar.ToString.ToLower
        Dim newValSet As Boolean = False
        Dim ctr As Integer = 0

        ' Only printable ASCII keys start a search. Other keys keep their default handling.
        Select Case (keyAsc < Keys.Space) Or (keyAsc > 127)
            Case True
                Exit Sub
        End Select

        e.Handled = True

        With ctrl
            ' Searches from the item after the current one, then wraps to the start. Example: with
            ' Apple, Avocado and Banana and Apple selected, "a" selects Avocado, and pressing "a"
            ' again wraps back to Apple.
            For ctr = currVal + 1 To .Items.Count - 1
                If .Items(ctr).ToString.ToLower.StartsWith(keyChrLower) Then
                    .Text = .Items(ctr).ToString
                    newValSet = True
                    Exit For
                End If
            Next

            If newValSet = False Then
                'do not have item value, try from beginning of list
                For ctr = 0 To currVal
                    If .Items(ctr).ToString.ToLower.StartsWith(keyChrLower) Then
                        .Text = .Items(ctr).ToString
                        newValSet = True
                        Exit For
                    End If
                Next
            End If

            If newValSet Then .SelectAll()
        End With
    End Sub

    ''' <summary>
    ''' Limit the number of characters entered into the text box.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBoxKeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If TypeOf (sender) Is TextBox Then
            Dim ctrl As TextBox = CType(sender, TextBox)
            If ctrl.TextLength = ctrl.MaxLength Then
                Beep()
                e.Handled = True
            End If
            ' The label then reads its text plus the count, e.g. "Name (12)".
            Dim charsLeft As Integer = ctrl.MaxLength - ctrl.TextLength
            Dim lbl As Control = FindMyControl("lbl" & ctrl.Name)
            If lbl IsNot Nothing Then lbl.Text = lbl.AccessibleDescription & " (" & charsLeft.ToString & ")"
        End If
    End Sub

    ''' <summary>
    ''' Restore the label text when leaving the text box.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBoxLostFocus(sender As Object, e As System.EventArgs)
        Dim ctrl As TextBox = CType(sender, TextBox)

        Dim lbl As Control = FindMyControl("lbl" & ctrl.Name)
        If lbl IsNot Nothing Then lbl.Text = lbl.AccessibleDescription
    End Sub

    ''' <summary>
    ''' Open the default text editor.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpenTextEditor(sender As Object, e As System.EventArgs)
        Dim txtBox As TextBox = CType(sender, TextBox)
        ' Read-only boxes still open the editor. ReadOnly is passed through, and the result
        ' replaces the text.
        If txtBox IsNot Nothing Then txtBox.Text = ShowTextEditor(txtBox.Text, txtBox.Font, txtBox.ForeColor.ToArgb, "Edit Text", txtBox.ReadOnly, False)
    End Sub

    ''' <summary>
    ''' Open the calculator window and do the calculation.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub OpenCalculator(sender As Object, e As System.EventArgs)
        Try
            Dim txtBox As TextBox = CType(sender, TextBox)
            If txtBox IsNot Nothing Then
                ' Skipped for read-only or disabled boxes.
                If Not txtBox.ReadOnly And txtBox.Enabled Then txtBox.Text = ShowCalculator(txtBox.Text)
            End If
        Catch ex As Exception
            Call WriteToLog(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Open the calendar to select and set a date.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub OpenCalendar(sender As Object, e As System.EventArgs)
        Try
            Dim txtBox As TextBox = CType(sender, TextBox)
            If txtBox IsNot Nothing Then
                If Not txtBox.ReadOnly And txtBox.Enabled Then
                    ' Cancel returns "", which keeps the date in the box.
                    Dim pickedDate As String = ShowCalendar(txtBox.Text)
                    If pickedDate.Length > 0 Then txtBox.Text = pickedDate
                End If
            End If
        Catch ex As Exception
            Call WriteToLog(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Given the name of the field, find the appropriate control.
    ''' </summary>
    ''' <param name="fldName">name of the field to find</param>
    ''' <returns>control (if found) / NOTHING if not</returns>
    ''' <remarks></remarks>
    Friend Function FindMyControl(ByVal fldName As String) As Control
        Dim ctrl As Control = Nothing

        Try
            If fldName.Length > 0 Then
                ' Only direct children of pnlForm are searched, and the first exact name match
                ' wins. Field names, "lbl" plus field name, field_C, field_E and field_0, field_1
                ' and so on all share this one namespace. A field named like another field's label
                ' or button would be found in its place.
                For Each oneCtrl In pnlForm.Controls
                    If oneCtrl.name = fldName Then
                        ctrl = oneCtrl
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try

        Return ctrl
    End Function

    ''' <summary>
    ''' Returns the format for a given field name.
    ''' </summary>
    ''' <param name="fldName">name of field</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FieldFormat(ByVal fldName As String) As String
        Dim fmtType As String = ""
        Dim ctr As Integer = 0

        Try
            'see if we have field name in field list
            If fldName.Length > 0 Then
                For ctr = 0 To _flds.GetUpperBound(0)
                    If _flds(ctr) = fldName Then
                        fmtType = _fmts(ctr)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try

        Return fmtType
    End Function

    ''' <summary>
    ''' Based on the control type, get the value in the field.
    ''' </summary>
    ''' <param name="fldName">name of the field</param>
    ''' <param name="getSelectedChecklistItem">for checked listbox - TRUE to just get the selected line / FALSE [DEFAULT] to get all checked items</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetFieldValue(ByVal fldName As String, Optional ByVal getSelectedChecklistItem As Boolean = False) As Object
        Dim fldVal As Object = Nothing
        Dim ctr As Integer = 0

        Try
            Dim ctrl As Control = FindMyControl(fldName)
            If ctrl IsNot Nothing Then
                ' CheckedListBox is tested before ListBox because it derives from ListBox and
                ' would otherwise take the ListBox branch.
                If TypeOf (ctrl) Is CheckBox Then
                    Dim chkBox As CheckBox = CType(ctrl, CheckBox)
                    fldVal = "No"
                    If chkBox IsNot Nothing Then
                        If chkBox.Checked Then
                            fldVal = "Yes"
                        End If
                    End If
                ElseIf TypeOf (ctrl) Is CheckedListBox Then
                    Dim chklst As CheckedListBox = CType(ctrl, CheckedListBox)
                    If chklst IsNot Nothing Then
                        If chklst.CheckedItems.Count > 0 Then
                            ' With getSelectedChecklistItem the highlighted line is returned.
                            ' Otherwise the checked items are joined with pipes. When nothing is
                            ' checked the result is Nothing, even if a line is highlighted.
                            If getSelectedChecklistItem Then
                                If chklst.SelectedIndex > -1 Then
                                    fldVal = chklst.SelectedItem.ToString
                                End If
                            Else
                                Dim newval As String = ""
                                For ctr = 0 To chklst.CheckedItems.Count - 1
                                    newval &= chklst.CheckedItems(ctr).ToString & "|"
                                Next
                                fldVal = newval.TrimEnd("|")
                            End If
                        End If
                    End If
                ElseIf TypeOf (ctrl) Is ListBox Then
                    Dim lst As ListBox = CType(ctrl, ListBox)
                    If lst IsNot Nothing Then
                        If lst.SelectedIndex > -1 Then
                            fldVal = lst.SelectedItem.ToString
                        End If
                    End If
                ElseIf TypeOf (ctrl) Is ctrlImage Then
                    fldVal = Nothing
                    Dim img As ctrlImage = CType(ctrl, ctrlImage)
                    If img IsNot Nothing Then fldVal = img.ImageBinary
                ElseIf TypeOf (ctrl) Is ComboBox Then
                    fldVal = ctrl.Text
                Else
                    ' Text boxes land here. Their Tag is a height, so their text is returned.
                    If ctrl.Tag IsNot Nothing Then
                        If ctrl.Tag.ToString = "attach" Then
                            fldVal = ctrl.Tag
                        Else
                            fldVal = ctrl.Text
                        End If
                    Else
                        If ctrl.Text IsNot Nothing Then
                            fldVal = ctrl.Text
                        Else
                            fldVal = Nothing
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try

        Return fldVal
    End Function

    ''' <summary>
    ''' Based on the control type, change the value in the field.
    ''' </summary>
    ''' <param name="fldName">name of the field</param>
    ''' <param name="fldValue">value for field</param>
    ''' <param name="fldFormat">field format [optional]</param>
    ''' <remarks></remarks>
    Friend Sub SetFieldValue(ByVal fldName As String, ByVal fldValue As Object, Optional ByVal fldFormat As String = "")
        Dim ctr As Integer = 0

        Try
            Dim ctrl As Control = FindMyControl(fldName)
            If ctrl IsNot Nothing Then
                If TypeOf (ctrl) Is ctrlImage Then
                    Dim img As ctrlImage = CType(ctrl, ctrlImage)
                    If img IsNot Nothing Then
                        img.ImageBinary = fldValue
                    End If
                    Exit Sub
                Else
                    ' Nothing becomes "" for every type except the image control, which receives
                    ' the raw value. DBNull from a data row turns into "" through ToString.
                    If fldValue Is Nothing Then fldValue = ""
                End If

                If TypeOf (ctrl) Is CheckBox Then
                    Dim chkBox As CheckBox = CType(ctrl, CheckBox)
                    Dim newVal As String = fldValue.ToString
                    If chkBox IsNot Nothing Then chkBox.Checked = (newVal = "Yes")
                ElseIf TypeOf (ctrl) Is CheckedListBox Then
                    Dim chklst As CheckedListBox = CType(ctrl, CheckedListBox)
                    If chklst IsNot Nothing Then
                        Dim newVal As String = fldValue.ToString
                        ' The checks of the record shown before are cleared, so an empty value
                        ' leaves nothing checked. Values missing from the list are added and each
                        ' listed value is checked. Example: "a|b" checks a and b only.
                        For ctr = 0 To chklst.Items.Count - 1
                            chklst.SetItemChecked(ctr, False)
                        Next
                        If newVal.Length > 0 Then
                            Dim lst() As String = Nothing
                            If fldValue.ToString.Contains("|") Then
                                lst = newVal.Split("|")
                            Else
                                ReDim lst(0)
                                lst(0) = newVal
                            End If

                            For ctr = 0 To lst.GetUpperBound(0)
                                If chklst.Items.Contains(lst(ctr)) = False Then chklst.Items.Add(lst(ctr))
                            Next

                            For ctr = 0 To chklst.Items.Count - 1
                                Dim tmp As String = chklst.Items(ctr).ToString
                                If lst.Contains(tmp) Then chklst.SetItemChecked(ctr, True)
                            Next
                            lst = Nothing
                        End If
                    End If
                ElseIf TypeOf (ctrl) Is ListBox Then
                    If fldValue.ToString.Length > 0 Then
                        Dim lst As ListBox = CType(ctrl, ListBox)
                        Dim newVal As String = fldValue.ToString
                        If lst IsNot Nothing Then
                            If lst.Items.Contains(newVal) = False Then lst.Items.Add(newVal)
                            lst.SelectedItem = newVal
                        End If
                    End If
                ElseIf TypeOf (ctrl) Is ComboBox Then
                    Dim cbo As ComboBox = CType(ctrl, ComboBox)
                    Dim newVal As String = fldValue.ToString
                    If cbo IsNot Nothing Then
                        ' A DropDownList combo only shows text that is one of its items, so an
                        ' unknown value is added to the list first.
                        If cbo.Items.Contains(newVal) = False Then cbo.Items.Add(newVal)
                        cbo.Text = newVal
                    End If
                Else
                    Dim newVal As String = fldValue.ToString
                    ' A format, when given, is applied to plain fields before display.
                    If fldFormat.Length > 0 Then newVal = FormatDisplayText(newVal, fldFormat)
                    ctrl.Text = newVal
                End If
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show the contents of the data row in the control.
    ''' </summary>
    ''' <param name="dRow">record</param>
    ''' <remarks></remarks>
    Friend Sub ShowDataRow(ByRef dRow As DataRow)
        Dim ctr As Integer = 0

        Try
            If dRow IsNot Nothing Then
                'set the original data row values so that we can easily switch a value back if incoming is bad
                _origRow = dRow.Table.NewRow()
                _origRow.ItemArray = dRow.ItemArray

                For ctr = 0 To _flds.GetUpperBound(0)
                    ' Fields not marked visible are not shown. Their values come back from the
                    ' snapshot when the record is read.
                    If _viss(ctr) = "x" Then
                        Dim fldVal As Object = dRow.Item(_flds(ctr))
                        Call SetFieldValue(_flds(ctr), fldVal, _fmts(ctr))
                    End If
                Next
            End If
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Read the fields from the control into the data row fields.
    ''' </summary>
    ''' <param name="dRow">record</param>
    ''' <returns>TRUE if valid, FALSE if not (update sequence and data format)</returns>
    ''' <remarks></remarks>
    Friend Function ReadDataRow(ByRef dRow As DataRow) As Boolean
        Dim success As Boolean = True
        Dim ctr As Integer = 0

        Try
            If dRow IsNot Nothing Then
                'begin editing the record
                dRow.BeginEdit()

                For ctr = 0 To _flds.GetUpperBound(0)
                    If _viss(ctr) = "x" Then
                        Dim fldVal As Object = GetFieldValue(_flds(ctr))
                        Select Case _typs(ctr)
                            Case mData.FLDTYPE_INT, mData.FLDTYPE_BIGINT, mData.FLDTYPE_NUMERIC
                                If fldVal Is Nothing Then fldVal = 0
                                If fldVal.ToString.Length = 0 Then fldVal = "0"
                                ' An empty or non-numeric entry is stored as 0, never as DBNull.
                                ' CInt rounds halves to even, so "2.5" gives 2 and "3.5" gives 4.
                                If Not IsNumeric(fldVal.ToString) Then fldVal = "0"
                                If _typs(ctr) = mData.FLDTYPE_INT Then
                                    dRow.Item(_flds(ctr)) = CInt(fldVal)
                                ElseIf _typs(ctr) = mData.FLDTYPE_BIGINT Then
                                    dRow.Item(_flds(ctr)) = CLng(fldVal)
                                ElseIf _typs(ctr) = mData.FLDTYPE_NUMERIC Then
                                    dRow.Item(_flds(ctr)) = CDbl(fldVal)
                                End If
                            Case mData.FLDTYPE_DATE
                                If fldVal Is Nothing Then
                                    dRow.Item(_flds(ctr)) = DBNull.Value
                                Else
                                    If fldVal.ToString.Length = 0 Then
                                        dRow.Item(_flds(ctr)) = DBNull.Value
                                    Else
                                        ' An empty or unparseable date is stored as DBNull and is
                                        ' not reported as a failure.
                                        If Not IsDate(fldVal) Then
                                            dRow.Item(_flds(ctr)) = DBNull.Value
                                        Else
                                            dRow.Item(_flds(ctr)) = CDate(fldVal)
                                        End If
                                    End If
                                End If
                            Case mData.FLDTYPE_IMAGE 'no additional conversions
                                dRow.Item(_flds(ctr)) = fldVal
                            Case mData.FLDTYPE_MEMO
                                If fldVal Is Nothing Then fldVal = ""
                                dRow.Item(_flds(ctr)) = fldVal.ToString
                            Case Else
                                If fldVal Is Nothing Then fldVal = ""
                                If fldVal.ToString.Length > 255 Then fldVal = fldVal.ToString.Substring(0, 254)
                                dRow.Item(_flds(ctr)) = fldVal.ToString
                        End Select
                    Else
                        ' Hidden fields are copied back from the snapshot taken in ShowDataRow.
                        ' Without an earlier ShowDataRow they are left as they are.
                        If _origRow IsNot Nothing Then
                            dRow.Item(_flds(ctr)) = _origRow.Item(_flds(ctr))
                        End If
                    End If
                Next

                dRow.EndEdit()
            End If

            ' Returns True whenever no exception occurred. Values replaced by 0 or DBNull above
            ' still count as valid.
            success = True
        Catch ex As Exception
            success = False
            Call WriteToLog(ex)
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Collapse all collapsible controls.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCollapse_Click(sender As System.Object, e As System.EventArgs) Handles btnCollapse.Click
        Call ExpandCollapseAll(True)
    End Sub

    ''' <summary>
    ''' Expand all collapsible controls.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnExpand_Click(sender As System.Object, e As System.EventArgs) Handles btnExpand.Click
        Call ExpandCollapseAll(False)
    End Sub

    ''' <summary>
    ''' Do one action on all collapsible fields.
    ''' </summary>
    ''' <param name="collapseAll">TRUE to collapse all controls / FALSE to expand</param>
    ''' <remarks></remarks>
    Private Sub ExpandCollapseAll(ByVal collapseAll As Boolean)
        On Error Resume Next

        Dim ctr As Integer = 0
        If _collapseFlds IsNot Nothing Then
            For ctr = 0 To _collapseFlds.Count - 1
                Dim fldName As String = _collapseFlds(ctr)
                Call ExpandCollapseField(fldName, collapseAll)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Set the result flag to OK.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        RaiseEvent _RequestClose(True)
    End Sub

    ''' <summary>
    ''' Set the result flag to Cancel.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseEvent _RequestClose(False)
    End Sub

    ''' <summary>
    ''' Restack buttons as needed when the width changes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ctrlForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        If _isLoaded Then
            ' Only width changes restack buttons. Height changes do nothing here.
            If Me.Width <> _lastFormWidth Then
                Call RestackButtons()
                _lastFormWidth = Me.Width 'remember the width so we only restack on change
            End If
        End If
    End Sub

    Friend Sub RestackButtons()
        Dim fldWidth As Integer = pnlForm.Width - (_defLeft * 2)
        Dim iTop As Integer = 0
        Dim oTop As Integer = 0
        Dim newTop As Integer = 0
        Dim lineCtr As Integer = 0
        Dim ctr As Integer = 0

        Try
            For ctr = 0 To _btns.GetUpperBound(0)
                Dim sButton As String = _btns(ctr)
                If sButton.Length > 0 Then
                    Dim strFld As String = _flds(ctr)
                    Dim blnHasCollExpBtns As Boolean = False
                    Dim btnLeftStart As Integer = _defLeftBtn
                    Dim lines() As String = Nothing
                    Dim buttonWidth As Integer = 0
                    Dim lastBtm As Integer = 0

                    Dim collapseBtn As Control = FindMyControl(strFld & "_C")
                    If collapseBtn IsNot Nothing Then blnHasCollExpBtns = True

                    If sButton.Contains(";") Then
                        lines = sButton.Split(";")
                    Else
                        ReDim lines(0)
                        lines(0) = sButton
                    End If

                    Dim lbl As Control = FindMyControl("lbl" & strFld)
                    ' The first button row is the label top minus 6, matching the placement in
                    ' AddButtons. Example: a label moved to 108 gives buttons at 102. A field
                    ' without a label keeps the row of its first button.
                    If lbl IsNot Nothing Then iTop = lbl.Top - 6 Else iTop = FindMyControl(strFld & "_0").Top

                    lineCtr = lines.GetUpperBound(0)
                    Dim btn As Control = FindMyControl(strFld & "_" & lineCtr.ToString)
                    ' oTop is the top of this field's last button before moving, and lastBtm is
                    ' its bottom. Only controls that start below lastBtm shift.
                    If btn IsNot Nothing Then oTop = btn.Top
                    newTop = oTop

                    'bottom of the last button before restacking
                    lastBtm = newTop + _btnSize

                    'identify maximum button width
                    For lineCtr = 0 To lines.GetUpperBound(0)
                        Dim sz As Size = TextRenderer.MeasureText(lines(lineCtr), Me.pnlForm.Font)
                        If sz.Width > buttonWidth Then buttonWidth = sz.Width
                    Next
                    buttonWidth += 10

                    For lineCtr = 0 To lines.GetUpperBound(0)
                        ' Same width and wrap rule as AddButtons.
                        Dim btnTotalWidth As Integer = btnLeftStart + buttonWidth + 6
                        If blnHasCollExpBtns Then btnTotalWidth += 56
                        If btnTotalWidth > fldWidth Then
                            btnLeftStart = _defLeftBtn
                            iTop += _btnSize + 4
                        End If

                        btn = FindMyControl(strFld & "_" & lineCtr.ToString)
                        If btn IsNot Nothing Then
                            btn.Top = iTop
                            btn.Left = btnLeftStart
                            newTop = iTop
                        End If

                        btnLeftStart += buttonWidth + 4
                    Next

                    lines = Nothing

                    'move things down as needed
                    If newTop <> oTop Then
                        ' When the last button row moves, every later control shifts by the same
                        ' amount. This field's own buttons are excluded by their name prefix.
                        Dim adjustSpacing As Integer = newTop - oTop

                        For Each ctrlDown As Control In pnlForm.Controls
                            If ctrlDown.Name.Contains(strFld & "_") = False Then
                                If ctrlDown.Top > lastBtm Then
                                    ctrlDown.Top += adjustSpacing
                                End If
                            End If
                        Next

                        pnlForm.Refresh()
                    End If
                End If
            Next
        Catch ex As Exception
            Call WriteToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paint the background of the panel.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PaintBackground(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlForm.Paint
        On Error Resume Next

        Dim g As Graphics = e.Graphics
        ' Horizontal gradient across the panel width, from the application default colour at the
        ' left edge to white at the right.
        Dim lg As New LinearGradientBrush(New Point(0, 0), New Point(pnlForm.Width, 0), _backcolorDark, _backcolorLight)
        g.FillRectangle(lg, pnlForm.ClientRectangle)
        lg.Dispose()
    End Sub

    ''' <summary>
    ''' Redraw control on resize.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' Repaints so the gradient is recomputed for the new width.
        Me.Refresh()
    End Sub
End Class
