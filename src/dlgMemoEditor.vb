' A modal memo editor: ShowTextEditor sets up the toolbar for read-only and simple modes, chooses
' a font from the caller, saved preferences or the font combos, restores the saved form geometry,
' then shows the dialog and returns the edited or original text. Font choices and form size and
' position persist through gUtils user preferences under one section key. Bullet mode is a
' three-state cycle (off, level 1, level 2) shared by the bullets button, Ctrl+B and the Enter
' handler, which adds the current prefix to each new line. _isLoaded keeps combo events from
' rebuilding the font during setup, and _isClosing stops background repainting once a close button
' is pressed.
Option Explicit On

Imports System.Drawing.Drawing2D

Friend Class dlgMemoEditor

  ''' <summary>
  ''' Set from the final caption just before the dialog is shown.
  ''' </summary>
  Private _printCaption As String = ""
  Private _defaultValue As String = ""
  ''' <summary>
  ''' An empty menu replaces the text box's default right-click menu; keyboard shortcuts stay on
  ''' through ShortcutsEnabled.
  ''' </summary>
  Private ReadOnly _blankContextMenu As New ContextMenu
  Private ReadOnly _sectionKey As String = "MemoEditor"

  Private _isClosing As Boolean = False
  Private _isLoaded As Boolean = False
  Private _isReadOnly As Boolean = False

  Private _enableBullets As Boolean = False
  ''' <summary>
  ''' Level-one prefix; ToggleBullets strips and re-adds exactly this string, so changing it stops
  ''' earlier prefixes from being recognized.
  ''' </summary>
  Private _bulletText As String = "    " & Chr(149) & " "
  Private _bulletTextEx As String = "          -- "
  ''' <summary>
  ''' Selections are split on LF only, so "a" CR LF "b" splits into "a" CR and "b", and each prefix
  ''' lands right after the LF, at a real line start.
  ''' </summary>
  Private _crText As String = vbLf
  ''' <summary>
  ''' Set on the Control key's KeyDown and cleared by most other keys, so Ctrl+B arrives as Control
  ''' followed by B.
  ''' </summary>
  Private _ctrlKey As Boolean = False
  ''' <summary>
  ''' Both False means bullets off; AdjustLevels never leaves both True.
  ''' </summary>
  Private _level1 As Boolean = False
  Private _level2 As Boolean = False

  'the colors of the background (set in 7/2012 to app BG here)
  Private ReadOnly _backcolorDark As Color = gApp.AppDefaultBackcolor
  ''' <summary>
  ''' The gradient runs horizontally from the dark colour at the left edge to this one at the right.
  ''' </summary>
  Private ReadOnly _backcolorLight As Color = Color.White

  ''' <summary>
  ''' Returns originalText unless OK is pressed in editable mode; on an error the text is returned
  ''' as it stood when the error occurred.
  ''' </summary>
  Friend Function ShowTextEditor(originalText As String, Optional textFont As Font = Nothing,
        Optional textColor As Integer = 0, Optional dialogCaption As String = "",
        Optional isReadOnly As Boolean = False, Optional isSimpleUI As Boolean = False) As String

    ' Starting from the original means Cancel, Close or a failure hands the caller's text back
    ' unchanged.
    Dim memoText As String = originalText
    Dim fName As String = ""
    Dim fSize As String = ""
    Dim fs As Integer = 0

    Try
      'initialize the flag
      _isClosing = False
      _isReadOnly = isReadOnly

      Me.FormBorderStyle = FormBorderStyle.Sizable
      Me.StartPosition = FormStartPosition.Manual

      'never allow a print from here
      Me.btnPrint.Visible = False
      Me.sepPrint.Visible = False

      'the email button
      Me.btnEmail.Visible = Not isSimpleUI
      Me.sepEmail.Visible = Not isSimpleUI

      'bullets only if editing allowed
      Me.btnBullets.Visible = Not _isReadOnly And Not isSimpleUI
      Me.sepBullets.Visible = Not _isReadOnly And Not isSimpleUI

      ' In read-only mode the renamed Cancel button is the only way out.
      If _isReadOnly Then
        'no OK button
        Me.btnOK.Visible = False

        Me.btnCancel.Text = "Close"
        Me.sepCancel.Visible = False
      End If

      '****************************
      'the starting fonts

      'by default, read the selected font from the prefs
      fName = gUtils.UserPrefRead(_sectionKey, "FontName", False)
      fSize = gUtils.UserPrefRead(_sectionKey, "FontSize", False)
      ' A missing or non-numeric stored size falls back to "9", so the later CSng conversions
      ' don't fail on it.
      If fSize.Length = 0 Then fSize = "9"
      If IsNumeric(fSize) = False Then fSize = "9"

      If isSimpleUI Then
        'no font, no size, no bullets
        Me.cboFont.Visible = False
        Me.cboSize.Visible = False
        Me.sepFont.Visible = False
        Me.btnBullets.Visible = False
        Me.sepBullets.Visible = False

        'apply the font, when provided
        If fName.Length > 0 Then
          ' In simple mode a saved font name overrides any font passed by the caller.
          textFont = New Font(fName, CSng(fSize), FontStyle.Regular)  '7/17/2021
        End If
      Else
        ' A caller-supplied font wins and hides the combos and bullets.
        If textFont IsNot Nothing Then
          'we are fine there
          fName = textFont.Name
          fSize = CStr(textFont.Size)
          'hide the combos
          Me.cboFont.Visible = False
          Me.cboSize.Visible = False
          Me.sepFont.Visible = False
          'not available
          Me.btnBullets.Visible = False
          Me.sepBullets.Visible = False
        Else
          '****************************
          'the font combos
          With Me.cboSize
            .Visible = True
            .Items.Clear()
            .Sorted = False
            'add the contents of the combo
            fs = 8
            Do
              .Items.Add(fs.ToString)
              fs += 1
            Loop Until fs > 32
            'set the starting value
            If fSize.Length > 0 Then
              ' Any SelectedIndexChanged raised here is ignored by UpdateFont because _isLoaded is
              ' still False.
              If .Items.Contains(fSize) Then .Text = fSize
            End If
          End With
          With Me.cboFont
            .Visible = True
            .Items.Clear()
            .Sorted = True

            'load the font names
            Dim fNames As ArrayList = gUtils.ReadFontNames
            If fNames IsNot Nothing Then
              For Each fontName As String In fNames
                .Items.Add(fontName)
              Next
              'set the starting value
              If fName.Length > 0 Then
                ' The saved font is applied only if its name is in the list from ReadFontNames;
                ' otherwise the text box keeps its current font.
                If .Items.Contains(fName) Then
                  .Text = fName
                  'force the actual font now
                  textFont = New Font(fName, CSng(fSize), FontStyle.Regular)  '5/12/2014
                End If
              End If
            End If
          End With
        End If
      End If


      '********************************************
      'configure as needed
      With Me.TextBox1
        .ShortcutsEnabled = True  '9/14/2013
        .ContextMenu = _blankContextMenu
        .ReadOnly = _isReadOnly
        .AcceptsReturn = True
        .AcceptsTab = True
        .Text = originalText
        .SelectionStart = 0
        .SelectionLength = 0
        ' Caps the text at 32767 characters.
        .MaxLength = Short.MaxValue  '7/17/2021
        'set the font if provided
        If textFont IsNot Nothing Then
          .Font = textFont
        End If
        'get the color if provided
        If textColor <> 0 Then
          ' textColor is a packed ARGB value, and zero is treated as "not given".
          .ForeColor = Color.FromArgb(textColor)
        End If
      End With

    'the dialog's caption
      If dialogCaption.Length > 0 Then
        'make sure to clip unneeded long extensions when provided with them
        If dialogCaption.Contains("; ") Then
          ' Keeps only the part before the first "; ", so "Notes; extra" becomes "Notes".
          Me.Text = dialogCaption.Substring(0, dialogCaption.IndexOf("; "))
        Else
          Me.Text = dialogCaption
        End If
      End If
      Me._printCaption = Me.Text

      'position the form...client size adjusts from there
      LocateMe()

      'set the process flag
      _isLoaded = True

      'show the dialog
      If Me.ShowDialog = Windows.Forms.DialogResult.OK Then
        ' Only OK sets DialogResult.OK, and OK is hidden in read-only mode.
        If Not (_isReadOnly) Then memoText = Me.TextBox1.Text Else memoText = originalText
      End If

      ' The combo values are saved whether the dialog ended with OK or Cancel; empty values leave
      ' the stored preferences alone.
      fName = Me.cboFont.Text
      fSize = Me.cboSize.Text
      If fName.Length > 0 Then gUtils.UserPrefSave(_sectionKey, "FontName", fName, False)
      If fSize.Length > 0 Then gUtils.UserPrefSave(_sectionKey, "FontSize", fSize, False)

      '6/30/2021
      If _defaultValue.Length > 0 Then
        ' The extra value follows a fixed marker string, so the returned text carries both parts.
        memoText &= "###$$$!!!" & _defaultValue
      End If

      'save the form's size and location
      LocateMeSave()

    Catch ex As Exception
      ' After logging, the method still returns memoText.
      gUtils.WriteErrorLog("ShowTextEditor Failed:" & ControlChars.NewLine & ex.Message, ex.ToString, True)
    End Try

    Return memoText

  End Function

  ''' <summary>
  ''' Reads "width|height|top|left" and applies it only when there are exactly four fields; a
  ''' non-numeric field throws at CInt and is logged, keeping any values already set. StartPosition
  ''' was set to Manual beforehand so that the saved Top and Left take effect.
  ''' </summary>
  Private Sub LocateMe()

    Try
      'retrieve the previous size and location
      Dim s As String = gUtils.UserPrefRead(_sectionKey, "FormLocation", False)
      If s.Length > 0 Then
        Dim a As String() = s.Split("|"c)
        If a.Length = 4 Then
          Me.Width = CInt(a(0))
          Me.Height = CInt(a(1))
          Me.Top = CInt(a(2))
          Me.Left = CInt(a(3))
        End If
        a = Nothing
      Else
        'center it
        Me.StartPosition = FormStartPosition.CenterScreen
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try

  End Sub

  ''' <summary>
  ''' Writes the same "width|height|top|left" format that LocateMe reads.
  ''' </summary>
  Private Sub LocateMeSave()

    'saves the form's size and location
    On Error Resume Next

    Dim sVal As String = Me.Width.ToString & "|" & Me.Height.ToString & "|" &
      Me.Top.ToString & "|" & Me.Left.ToString
    ' Skipped while minimized so the minimized bounds don't replace the last useful geometry.
    If Me.WindowState <> FormWindowState.Minimized Then gUtils.UserPrefSave(_sectionKey, "FormLocation", sVal, False)

  End Sub

  Private Sub btnEmail_Click(sender As Object, e As EventArgs) Handles btnEmail.Click

    Try

      ' An empty memo sends nothing; Outlook is used only when OutlookIsActive reports it is
      ' running, otherwise the gUtils note sender is used.
      If Me.TextBox1.Text.Length > 0 Then
        'use the foreground process
        If gOutlook.OutlookIsActive(True) Then
          gOutlook.SendEmailMessage("", Me.Text, Me.TextBox1.Text, Nothing, "", "", True, "")
        Else
          gUtils.SendEmailNote("", Me.Text, Me.TextBox1.Text)
        End If
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try

  End Sub

  Private Sub cboFont_SelectedIndexChanged(sender As Object, e As EventArgs) _
      Handles cboFont.SelectedIndexChanged
    Call UpdateFont()
  End Sub

  Private Sub cboSize_SelectedIndexChanged(sender As Object, e As EventArgs) _
      Handles cboSize.SelectedIndexChanged
    Call UpdateFont()
  End Sub

  ''' <summary>
  ''' Requires text in both combos; a size that CSng can't convert is skipped by On Error Resume
  ''' Next, and the font stays as it was.
  ''' </summary>
  Private Sub UpdateFont()

    On Error Resume Next
    If _isLoaded Then
      'get the selected values and construct the font
      Dim fName As String = Me.cboFont.Text
      Dim fSize As String = Me.cboSize.Text
      If fName.Length > 0 And fSize.Length > 0 Then
        Me.TextBox1.Font = New System.Drawing.Font(fName, CSng(fSize), FontStyle.Regular)
      End If
    End If

  End Sub

  Private Sub btnBullets_Click(sender As Object, e As EventArgs) Handles btnBullets.Click
    ' Keeps the selection highlighted while the toolbar button has focus, so the user sees which
    ' lines will be rewritten.
    Me.TextBox1.HideSelection = False
    ' The level advances first and then the selection is rewritten with the new level's prefix:
    ' off to 1 adds level-one prefixes, 1 to 2 swaps them for level-two prefixes, and 2 to off
    ' strips them.
    AdjustLevels()
    ToggleBullets()
  End Sub


  ''' <summary>
  ''' Acts only on selected text; each line loses both prefixes wherever they appear and gets the
  ''' current level's prefix, if any.
  ''' </summary>
  Private Sub ToggleBullets()

    On Error Resume Next

    Dim ss As Integer = 0

    If Me.TextBox1.SelectedText.Length > 0 Then
      'the selection start value
      ss = Me.TextBox1.SelectionStart
      'remove bullets, when present
      Dim count As Integer = 0
      Dim arr As String() = Me.TextBox1.SelectedText.Split(CChar(_crText))
      For Each s As String In arr
        s = s.Replace(_bulletText, "")
        s = s.Replace(_bulletTextEx, "")
        If _level2 Then
          s = _bulletTextEx & s
        ElseIf _level1 Then
          s = _bulletText & s
        End If
        'update the array
        arr(count) = s
        count += 1
      Next
      'reassemble array
      Dim newText As String = String.Join(_crText, arr)
      ' Replacing SelectedText moves the caret, so the start is restored and the selection is set
      ' to cover the rewritten text.
      Me.TextBox1.SelectedText = newText
      'restore
      Me.TextBox1.SelectionStart = ss
      Me.TextBox1.SelectionLength = newText.Length
      arr = Nothing
    End If

  End Sub

  Private Sub AdjustLevels()

    'levels: 0, 1, 2 (values)
    Dim baseFont As New Font(Me.btnBullets.Font.Name, Me.btnBullets.Font.Size, FontStyle.Regular)
    Try
      'first entry?
      If _level1 = False And _level2 = False Then
        _level1 = True
        ' The button's look shows the level: bold on yellow for level 1, bold italic on lime for
        ' level 2, and plain with the toolbar colour for off.
        Me.btnBullets.Font = New Font(baseFont.Name, baseFont.Size, FontStyle.Bold)
        Me.btnBullets.BackColor = Color.Yellow

      ElseIf _level1 = True And _level2 = False Then
        _level1 = False
        _level2 = True
        Me.btnBullets.Font = New Font(baseFont.Name, baseFont.Size, FontStyle.Italic Or FontStyle.Bold)
        Me.btnBullets.BackColor = Color.Lime

      ElseIf _level1 = False And _level2 = True Then
        _level1 = False
        _level2 = False
        Me.btnBullets.BackColor = Me.ToolStrip1.BackColor
        Me.btnBullets.Font = baseFont
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, False, "")
    End Try

  End Sub

  ''' <summary>
  ''' Works only when the bullets button is visible, that is, in editable, full-toolbar mode without
  ''' a caller font.
  ''' </summary>
  Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown

    Try
      'entering list items?
      If Me.btnBullets.Visible = False Then Exit Sub

      Select Case e.KeyCode
        Case Keys.B
          ' Ctrl+B only advances the level; unlike the button, it leaves the existing text alone.
          If _ctrlKey Then AdjustLevels()

        Case Keys.ControlKey
          _ctrlKey = True

        Case Keys.Enter
          'cancel it
          e.Handled = True
          If _level1 Or _level2 Then
            'intercept the event; to add the prefix
            e.SuppressKeyPress = True
            ' Rebuilds the whole text around the caret: with level 1 and "ab" before the caret and
            ' "cd" after it, the result is "ab", CR LF, the prefix, then CR LF and "cd", with the
            ' caret placed right after the prefix.
            Dim memoText As String = Me.TextBox1.Text
            Dim cStart As Integer = Me.TextBox1.SelectionStart
            ' With a selection, the split point is the end of the selection, so the selected text
            ' stays on the left and is not replaced.
            If Me.TextBox1.SelectionLength > 0 Then cStart += Me.TextBox1.SelectionLength
            Dim leftString As String = memoText
            Dim rightString As String = ""
            'clip text to cursor position
            If leftString.Length > cStart Then leftString = leftString.Substring(0, cStart)
            'clip text past cursor position
            If memoText.Length > cStart Then
              rightString = memoText.Substring(cStart)
              'may start with a CR...clip it off
              If rightString.StartsWith(vbCr) Then rightString = rightString.Substring(1)
              ' A leading CR and any LFs after it are removed so the existing line break after the
              ' caret isn't doubled by the CR LF added below.
              rightString = rightString.TrimStart(CChar(vbLf))
            End If

            'append the new line prefix
            If _level2 Then
              'secondary level
              memoText = leftString & vbCrLf & _bulletTextEx
            ElseIf _level1 Then
              'primary level
              memoText = leftString & vbCrLf & _bulletText
            End If
            'get the new cursor location
            cStart = memoText.Length
            'concatenate and set
            If rightString.Length > 0 Then memoText &= vbCrLf & rightString

            'reset
            Me.TextBox1.Text = memoText
            ' Replacing Text resets the caret, so it is set explicitly to the end of the new
            ' prefix.
            Me.TextBox1.SelectionStart = cStart
            'reset it
            _ctrlKey = False
          Else
            'no bullets
          End If

        Case Else
          'reset it
          _ctrlKey = False
      End Select


    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try

  End Sub

  Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

    Try
      ' DialogResult is set only when validation passes; _isClosing is set first so the paint and
      ' resize handlers stop while the form closes.
      If Me.ValidateInput() Then
        _isClosing = True
        Me.DialogResult = DialogResult.OK
      Else
        'return back here
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub

  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    On Error Resume Next
    _isClosing = True
    Me.DialogResult = DialogResult.Cancel
  End Sub

  ''' <summary>
  ''' Returns True unless the Try body throws.
  ''' </summary>
  Private Function ValidateInput() As Boolean

    Dim rtn As Boolean = False

    Try

      rtn = True

    Catch ex As Exception
      rtn = False
      gUtils.WriteErrorLog("ValidateInput" & ControlChars.NewLine & ex.Message, ex.ToString, False)
    End Try

    Return rtn

  End Function

  '********************************************************************
  'this project uses a gradient background that reacts to form size and refresh
  Private Sub PaintBackground(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) _
     Handles MyBase.Paint
    On Error Resume Next
    If _isClosing = True Then Exit Sub

    Dim g As Graphics = e.Graphics
    ' The gradient spans the full form width and is used to fill the client area; the brush is
    ' disposed on each paint.
    Dim lgBrush As New LinearGradientBrush(New Point(0, 0), New Point(Me.Width, 0),
            _backcolorDark, _backcolorLight)
    g.FillRectangle(lgBrush, Me.ClientRectangle)
    lgBrush.Dispose()

  End Sub

  Private Sub Me_Resize(sender As Object, e As System.EventArgs) _
     Handles MyBase.Resize
    On Error Resume Next
    ' Refresh repaints the whole form so the gradient stretches to the new width.
    If _isClosing = True Then Exit Sub
    'have the gradient background redrawn
    Me.Refresh()
  End Sub

End Class
