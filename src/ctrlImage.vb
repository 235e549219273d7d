' A Windows Forms control that shows one image and lets the user browse for, paste, drop in by
' file name or clear it. Each image it holds is written to a file in a per-application temp
' folder, and _imageFileName names that file. Callers set _imageFileName, then call
' LookupSettings, then LoadSelectedImage. LoadSelectedImage loads the file into the hidden
' picMeasure box at natural size, shrinks it to the size cap or re-renders it, then fits picImage
' inside the control. The ImageBinary getters read the bytes back from that file; user actions
' raise _ImageChanged and _ValueChanged, while programmatic setters and UpdateImageFile raise
' neither.
Imports System.ComponentModel
Imports System.IO
Friend Class ctrlImage
  ''' <summary>
  ''' Path of the file behind the shown image; empty means no backing file, and ClearImage and
  ''' failed loads reset it to empty.
  ''' </summary>
  Private _imageFileName As String = "" 'file name image in picImage
  ''' <summary>
  ''' Filled by ResetImageBoxes the first time either size is zero, then used to restore both
  ''' picture boxes.
  ''' </summary>
  Private _origWidth As Single = 0  'original PictureBox width
  Private _origHeight As Single = 0 'original Picture reserve HT
  ''' <summary>
  ''' Set by LookupSettings from the control's size; LoadSelectedImage does nothing while either
  ''' value is zero or negative.
  ''' </summary>
  Private _idealWidth As Single = 0
  Private _idealHt As Single = 0
  ''' <summary>
  ''' Size cap from ImageResizeValues; it is applied only when both values are positive.
  ''' </summary>
  Private _imageResizeWidth As Integer = 0 'image resize width
  Private _imageResizeHeight As Integer = 0 'image resize height
  Private _imageResizeValuesRead As Boolean = False  'True if image resize values read from INI file

  ''' <summary>
  ''' The trailing backslash lets a file name be appended directly.
  ''' </summary>
  Private _desktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
  ''' <summary>
  ''' Used with StartsWith to tell images kept in the temp folder apart from files the user picked.
  ''' </summary>
  Private _tempDir As String = GetTempDirectory()  'directory temp for temp file access
  Private _lastPath As String = ""
  Private _myName As String = "ctrlImage."

  Private Structure LabelLocation
    Dim labelText As String
    Dim pctFromTop As Single
    Dim pctFromLeft As Single
  End Structure


  Private _isInEditMode As Boolean = False
  Private _showImageFullSize As Boolean = False

  Friend Event MouseDidClick(ByVal ctrlName As String)

  Friend Event _ImageChanged(ByVal imageCleared As Boolean, ByVal fieldName As String)
  Friend Event _ValueChanged(sender As Object, e As EventArgs)
  Friend Event _ImageMarkerUpdated(ByRef markerNumber As String, ByVal newMarker As Boolean, markerDeleted As Boolean, ByVal fieldName As String)
  Friend Event _ImagePreview(imageFileName As String, markerInfo As String)

  Private _lblLocs() As LabelLocation = Nothing
  Private _autoResizeImgCtrl As Boolean = False
  Private Const ImageExtensionsBMP As String = "Bitmap Image Files (*.bmp)|*.bmp|"
  Private Const ImageExtensionsJPG As String = "JPG Image Files (*.jpg)|*.jpg|"
  Private Const ImageExtensionsGIF As String = "GIF Image Files (*.gif)|*.gif|"
  Private Const ImageExtensionsPNG As String = "PNG Image Files (*.png)|*.png|"

  Friend ReadOnly Property ImageCurrentWidth As Integer
    Get
      Return picMeasure.Width
    End Get
  End Property
  Friend ReadOnly Property ImageCurrentHeight As Integer
    Get
      Return picMeasure.Height
    End Get
  End Property
  ''' <summary>
  ''' The value "none" gives a view-only control with browse, delete, crop and tools disabled; any
  ''' other string enables them, and detach follows only whether an image is shown. The setter
  ''' always ends with LookupSettings, so the ideal sizes track the control's current size.
  ''' </summary>
  Friend WriteOnly Property PageMode As String
    Set(value As String)
      Dim hasImage As Boolean = picImage.Image IsNot Nothing
      picMeasure.Visible = False
      miImageClip.Enabled = hasImage
      _isInEditMode = False
      btnShowClipper.Enabled = True
      Select Case value
        Case "none"
          miImageCrop.Enabled = False
          btnTools.Enabled = False
          miBrowseImg.Enabled = False
          miDeleteImg.Enabled = False
          miDetachImg.Enabled = hasImage
        Case Else
          miImageCrop.Enabled = hasImage
          btnTools.Enabled = True
          miBrowseImg.Enabled = True
          miDeleteImg.Enabled = hasImage
          miDetachImg.Enabled = hasImage
          _isInEditMode = True
      End Select
      Me.Enabled = True
      LookupSettings()
    End Set
  End Property
  Friend WriteOnly Property ShowToolBar As Boolean
    Set(value As Boolean)
      ToolStrip1.Visible = value
    End Set
  End Property
  Friend ReadOnly Property ImageFileName As String
    Get
      Return _imageFileName
    End Get
  End Property
  Friend WriteOnly Property AutoResizeImgCtrl As Boolean
    Set(value As Boolean)
      _autoResizeImgCtrl = value
    End Set
  End Property
  Friend WriteOnly Property ShowImageFullSize As Boolean
    Set(value As Boolean)
      _showImageFullSize = value
    End Set
  End Property

  Private Sub miSelectScanner_Click(sender As Object, e As EventArgs) Handles miSelectScanner.Click

  End Sub
  Private Sub miScanImage_Click(sender As Object, e As EventArgs) Handles miScanImage.Click

  End Sub

  ''' <summary>
  ''' The path is not checked here; if the load fails, LoadSelectedImage's catch clears the name. No
  ''' change events are raised.
  ''' </summary>
  Friend Sub UpdateImageFile(ByVal imageFileName As String)
    Try
      _imageFileName = imageFileName
      LookupSettings()
      LoadSelectedImage()
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub
  ''' <summary>
  ''' The setter writes the bytes to a new temp .bmp and loads it; Nothing, DBNull, non-arrays and
  ''' arrays of 0 or 1 bytes clear the image. The getter returns a one-element array when there is
  ''' no file, which the setter treats as blank, so an empty value survives a round trip.
  ''' </summary>
  Friend Property ImageBinary As Object
    Set(value As Object)
      Dim blankImage As Boolean = True
      If value IsNot Nothing And value IsNot DBNull.Value Then
        If IsArray(value) Then
          ' An array that is not Byte() fails this conversion, and with no Try here the exception
          ' goes to the caller.
          Dim imageData() As Byte = value
          If imageData.Length > 1 Then
            _imageFileName = CreateTempDirTempFile(".bmp") 'NOTE: do not delete this file
            btnShowClipper.Enabled = True
            If WriteBinaryFile(_imageFileName, imageData) Then 'write temp file
              LookupSettings()
              LoadSelectedImage()
              blankImage = False
            End If
          End If
        End If
      End If

      If blankImage Then
        ClearImage()
      End If
      Me.Refresh()
    End Set
    Get
      Dim imageData(0) As Byte  'initialize to 1 element
      Dim r As Object = imageData
      If _imageFileName.Length > 0 Then
        If File.Exists(_imageFileName) Then
          imageData = ReadBinaryFile(_imageFileName)
          r = imageData
        End If
      End If
      Return r
    End Get
  End Property
  ''' <summary>
  ''' Works like ImageBinary but is typed as Byte(), so callers get an array rather than an Object.
  ''' </summary>
  Friend Property ImageBinaryXML As Byte()
    Set(value As Byte())
      Dim blankImage As Boolean = True
      If value IsNot Nothing And value IsNot DBNull.Value Then
        If IsArray(value) Then
          If value.Length > 1 Then
            _imageFileName = CreateTempDirTempFile(".bmp") 'NOTE: do not delete this file
            btnShowClipper.Enabled = True
            If WriteBinaryFile(_imageFileName, value) Then 'write temp file
              LookupSettings()
              LoadSelectedImage()
              blankImage = False
            End If
          End If
        End If
      End If

      If blankImage Then
        ClearImage()
      End If
      Me.Refresh()
    End Set
    Get
      Dim imageData(0) As Byte  'initialize to 1 element
      If _imageFileName.Length > 0 Then
        If File.Exists(_imageFileName) Then
          imageData = ReadBinaryFile(_imageFileName)
        End If
      End If
      Return imageData
    End Get
  End Property
  ''' <summary>
  ''' A 500x300 control gives an ideal width of 490 and an ideal height of 260. It must run before
  ''' LoadSelectedImage, which reads these values.
  ''' </summary>
  Private Sub LookupSettings()
    Try
      ImageResizeValues(_imageResizeWidth, _imageResizeHeight)
      _idealHt = Me.Height - 40
      _idealWidth = Me.Width - 10
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub
  ''' <summary>
  ''' Shows the bytes straight from memory without writing a temp file, so a non-blank value leaves
  ''' _imageFileName and the ImageBinary getters unchanged.
  ''' </summary>
  Friend Sub DisplayImageOnUI(value As Object)
    Try

      Dim blankImage As Boolean = True
      If value IsNot Nothing And value IsNot DBNull.Value Then
        If IsArray(value) Then
          Dim imageData() As Byte = value
          If imageData.Length > 1 Then
            Dim memStream As New MemoryStream
            memStream.Write(imageData, 0, imageData.Length)
            memStream.Position = 0
            ' If the Bitmap cannot be built from the stream, the exception ends up in the Catch
            ' below.
            LoadSelectedImageFromMemoryStream(memStream)
            blankImage = False
            memStream.Close()
            memStream = Nothing
          End If
        End If
      End If

      If blankImage Then ClearImage()
      Me.Refresh()
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub

  ''' <summary>
  ''' read binary file into array
  ''' </summary>
  ''' <param name="fileName">file name</param>
  ''' <returns>binary array</returns>
  ''' <remarks>returns null if error</remarks>
  Private Function ReadBinaryFile(ByVal fileName As String) As Byte()
    ' A missing file yields this one-element array, which callers treat the same as no image.
    Dim fileData(0) As Byte  'initialize to one element to get the compiler to stop complaining of not being pre-initialized
    Try
      If File.Exists(fileName) Then
        fileData = My.Computer.FileSystem.ReadAllBytes(fileName)
      End If
    Catch ex As Exception
      fileData = Nothing  'error in reading file - null returned
    End Try
    Return fileData
  End Function

  ''' <summary>
  ''' write binary array into file
  ''' </summary>
  ''' <param name="fileName">file name</param>
  ''' <param name="bAry">binary data to write</param>
  ''' <returns>True if success; False if failure</returns>
  Private Function WriteBinaryFile(ByVal fileName As String, ByRef bAry() As Byte) As Boolean
    Dim ret As Boolean = True
    Try
      ' False overwrites any existing file instead of appending to it.
      My.Computer.FileSystem.WriteAllBytes(fileName, bAry, False)
    Catch ex As Exception
      ret = False
      Call Beep()
    End Try
    Return ret
  End Function

  Private Sub picImage_MouseClick(sender As Object, e As MouseEventArgs) Handles picImage.MouseClick
    RaiseEvent MouseDidClick(Me.Name)
  End Sub

  Private Sub miBrowseImg_Click(sender As Object, e As EventArgs) Handles miBrowseImg.Click
    BrowseForImageFile()
  End Sub

  Private Sub miDetachImg_Click(sender As Object, e As EventArgs) Handles miDetachImg.Click
    DetachImageFile()
  End Sub

  ''' <summary>
  ''' Clearing by the user reports imageCleared = True, unlike the loading paths.
  ''' </summary>
  Private Sub miDeleteImg_Click(sender As Object, e As EventArgs) Handles miDeleteImg.Click
    Try
      ClearImage()
      RaiseEvent _ImageChanged(True, Me.Name)
      RaiseEvent _ValueChanged(Me, Nothing)
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub

  Private Sub miImageCrop_Click(sender As Object, e As EventArgs) Handles miImageCrop.Click

  End Sub

  Private Sub miImageClip_Click(sender As Object, e As EventArgs) Handles miImageClip.Click

  End Sub
  Private Sub miPasteImg_Click(sender As Object, e As EventArgs) Handles miPasteImg.Click
    PasteImage()
  End Sub

  Private Sub picImage_DoubleClick(sender As Object, e As EventArgs) Handles picImage.DoubleClick
    ViewImage()
  End Sub
  ''' <summary>
  ''' When the shown image has no backing file, it is saved to a new temp .jpg, so from then on it
  ''' has a file name.
  ''' </summary>
  Private Sub ViewImage()
    Try

      If _imageFileName.Length = 0 Then
        If picImage.Image IsNot Nothing Then
          btnShowClipper.Enabled = True
          _imageFileName = CreateTempDirTempFile(".jpg") 'NOTE: do not delete this file
          Dim bm As New Bitmap(picImage.Image)
          bm.Save(_imageFileName)
          bm.Dispose()
        End If
      End If
      If _imageFileName.Length > 0 Then
        If File.Exists(_imageFileName) Then
        End If
      End If
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub

  ''' <summary>
  ''' Makes sure there is a backing file in the same way as ViewImage. It then picks a default
  ''' _lastPath once: desktop\image1.jpg for temp-folder images, otherwise the image's own path.
  ''' </summary>
  Private Sub DetachImageFile()
    Try
      If _imageFileName.Length = 0 Then
        If picImage.Image IsNot Nothing Then
          btnShowClipper.Enabled = True
          _imageFileName = CreateTempDirTempFile(".jpg") 'NOTE: do not delete this file
          Dim bm As New Bitmap(picImage.Image)
          bm.Save(_imageFileName)
          bm.Dispose()
        End If
      End If
      If _imageFileName.Length > 0 Then
        If _lastPath.Length = 0 Then
          If _imageFileName.StartsWith(_tempDir) Then
            _lastPath = _desktopPath & "image1.jpg"
          Else
            _lastPath = _imageFileName
          End If
        End If
        Dim newFileName As String = ""
        If newFileName.Length > 0 Then
          Dim bm As New Bitmap(picImage.Image)
          bm.Save(newFileName)
          If File.Exists(newFileName) Then
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
          End If
          bm.Dispose()
        End If
      End If
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub
  ''' <summary>
  ''' Builds an open-file filter with the matching type listed first; on first use _lastPath
  ''' defaults to desktop\*.bmp for temp-folder images.
  ''' </summary>
  Private Sub BrowseForImageFile()
    Dim filter As String = ""
    Try
      If _lastPath.Length = 0 Then
        If _imageFileName.StartsWith(_tempDir) Then
          _lastPath = _desktopPath & "*.bmp"
        Else
          _lastPath = _imageFileName
        End If
      End If
      Dim ext As String = ""
      Select Case ext
        Case "JPG"
          filter = ImageExtensionsJPG & ImageExtensionsBMP & ImageExtensionsGIF & ImageExtensionsPNG
        Case "GIF"
          filter = ImageExtensionsGIF & ImageExtensionsJPG & ImageExtensionsBMP & ImageExtensionsPNG
        Case "PNG"
          filter = ImageExtensionsPNG & ImageExtensionsJPG & ImageExtensionsBMP & ImageExtensionsGIF
        Case Else 'BMP
          filter = ImageExtensionsBMP & ImageExtensionsJPG & ImageExtensionsGIF & ImageExtensionsPNG
      End Select

      ' Each constant ends in "|", so the joined string would otherwise end with an empty filter
      ' entry.
      filter = filter.TrimEnd("|"c)

      Dim fn As String = ""
      If fn.Length > 0 Then
        ext = fn.Substring(fn.LastIndexOf("."c) + 1)
        _imageFileName = fn
        btnShowClipper.Enabled = True
        _lastPath = fn
        LookupSettings()
        LoadSelectedImage()
        RaiseEvent _ImageChanged(False, Me.Name)
        RaiseEvent _ValueChanged(Me, Nothing)
      End If
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub
  ''' <summary>
  ''' The first call records picMeasure's size; every call restores both boxes to it and puts back
  ''' the measure and zoom size modes.
  ''' </summary>
  Private Sub ResetImageBoxes()
    Try
      If _origWidth = 0 Or _origHeight = 0 Then
        _origWidth = picMeasure.Width
        _origHeight = picMeasure.Height
      End If
      picMeasure.Width = _origWidth
      picMeasure.Height = _origHeight
      picImage.Width = _origWidth
      picImage.Height = _origHeight
      picMeasure.SizeMode = PictureBoxSizeMode.AutoSize
      picImage.SizeMode = PictureBoxSizeMode.Zoom
    Catch ex As Exception
      Call Beep()
    End Try

  End Sub
  ''' <summary>
  ''' Requires LookupSettings to have set both ideal sizes and _imageFileName to be set; otherwise
  ''' it silently does nothing. picMeasure holds the image at its working size, and picImage shows
  ''' it scaled to fit.
  ''' </summary>
  Private Sub LoadSelectedImage()
    Dim resizeImage As Boolean = False
    Dim scaleMaster As Single = 1.0
    Dim scaleWidth As Single = 1.0
    Dim scaleHeight As Single = 1.0

    Try
      If _idealHt > 0 And _idealWidth > 0 And _imageFileName.Length > 0 Then

        'do the load
        With picMeasure
          .SizeMode = PictureBoxSizeMode.AutoSize
          .ImageLocation = _imageFileName
          .Load()

          Dim resizedImage As Image
          ' Full-size mode re-renders at the current size through ResizeImage; otherwise images
          ' larger than the cap are shrunk. For example, 1000x400 with a 480x320 cap becomes
          ' 480x192.
          If _showImageFullSize Then
            resizedImage = Me.ResizeImage(.Image, .Width, .Height, True)
            .Image = resizedImage
          Else
            If _imageResizeWidth > 0 And _imageResizeHeight > 0 Then
              If .Width > _imageResizeWidth Or .Height > _imageResizeHeight Then
                resizedImage = Me.ResizeImage(.Image, _imageResizeWidth, _imageResizeHeight, True)
                .Image = resizedImage
              End If
            End If
          End If
          ' Zoom is needed only if the working image still exceeds the ideal box.
          If .Width > _idealWidth Or .Height > _idealHt Then
            resizeImage = True
          End If
        End With

        'put image in view area
        With picImage
          .Width = _idealWidth
          .Height = _idealHt
          .Image = picMeasure.Image
          If resizeImage Then
            .SizeMode = PictureBoxSizeMode.Zoom
            ' With picMeasure at 980x130 and an ideal box of 490x260, scaleWidth is 0.5 and
            ' scaleHeight stays 1, so scaleMaster is 0.5 and picImage becomes 490x65.
            If picMeasure.Width > _idealWidth Then scaleWidth = _idealWidth / picMeasure.Width
            If picMeasure.Height > _idealHt Then scaleHeight = _idealHt / picMeasure.Height
            scaleMaster = scaleWidth
            If scaleHeight < scaleWidth Then scaleMaster = scaleHeight
            .Width = picMeasure.Width * scaleMaster
            .Height = picMeasure.Height * scaleMaster
          Else
            ' The image fits, so it is shown at natural size.
            .SizeMode = PictureBoxSizeMode.AutoSize
          End If
        End With
        btnShowClipper.Enabled = True
        miImageClip.Enabled = True
        miImageCrop.Enabled = True
      End If

    Catch ex As Exception
      ' Clearing the name makes the ImageBinary getters return the blank one-element array after
      ' any load failure.
      _imageFileName = ""
      btnShowClipper.Enabled = False
      Call Beep()
    End Try
  End Sub

  ''' <summary>
  ''' Unlike LoadSelectedImage, it calls LookupSettings itself only on the capped path and
  ''' recomputes the ideal sizes after every load.
  ''' </summary>
  Private Sub LoadSelectedImageFromMemoryStream(ByRef memStream As MemoryStream)
    Dim resizeImage As Boolean = False
    ' This is built outside the Try, so a stream that is not an image throws to the caller.
    Dim imageFromFile As System.Drawing.Bitmap = New Bitmap(memStream)
    Dim scaleMaster As Single = 1.0
    Dim scaleWidth As Single = 1.0
    Dim scaleHeight As Single = 1.0
    Try
      If _idealHt > 0 And _idealWidth > 0 Then

        'do the load
        With picMeasure
          .SizeMode = PictureBoxSizeMode.AutoSize
          .Image = imageFromFile
          If _showImageFullSize Then
            Dim tmp As Image = .Image
            .Image = Me.ResizeImage(tmp, .Width, .Height, True)
          Else
            LookupSettings()
            If _imageResizeWidth > 0 And _imageResizeHeight > 0 Then
              If .Width > _imageResizeWidth Or .Height > _imageResizeHeight Then
                Dim tmp As Image = .Image
                .Image = Me.ResizeImage(tmp, _imageResizeWidth, _imageResizeHeight, True)
              End If
            End If
          End If
          _idealHt = Me.Height - 40
          _idealWidth = Me.Width - 10
          If .Width > _idealWidth Or .Height > _idealHt Then
            resizeImage = True
          End If
        End With

        'put image in view area
        With picImage
          .Visible = False 'to stop flashing
          .Width = _idealWidth  'stop flicker
          .Height = _idealHt 'stop flicker
          .Image = picMeasure.Image
          If resizeImage Then
            .SizeMode = PictureBoxSizeMode.Zoom
            If picMeasure.Width > _idealWidth Then scaleWidth = _idealWidth / picMeasure.Width
            If picMeasure.Height > _idealHt Then scaleHeight = _idealHt / picMeasure.Height
            scaleMaster = scaleWidth
            If scaleHeight < scaleWidth Then scaleMaster = scaleHeight
            .Width = picMeasure.Width * scaleMaster
            .Height = picMeasure.Height * scaleMaster
          Else
            .SizeMode = PictureBoxSizeMode.AutoSize
          End If
          .Visible = True
        End With

      End If

    Catch ex As Exception
      _imageFileName = ""
      btnShowClipper.Enabled = False
      Call Beep()
    End Try
  End Sub
  ''' <summary>
  ''' Fits the image inside imgWidth x imgHeight. For example, 1000x400 into 480x320 gives
  ''' percentWidth 0.48 and percentHeight 0.8; the smaller, 0.48, is used, giving 480x192.
  ''' </summary>
  Private Function ResizeImage(ByVal origImage As System.Drawing.Image, _
                             ByVal imgWidth As Integer, _
                             ByVal imgHeight As Integer, _
                             Optional ByVal preserveAspectRatio As Boolean = True) _
                             As System.Drawing.Image

    'set the image so in case of an exception it returns the orig image
    Dim newImage As System.Drawing.Image = origImage

    Try
      Dim newSize As System.Drawing.Size = New Size(imgWidth, imgHeight)
      ' DETERMINE WHAT THE NEW DIMENSIONS SHOULD BE.
      Dim newWidth As Integer
      Dim newHeight As Integer

      If preserveAspectRatio Then
        Dim originalWidth As Integer = origImage.Width
        Dim originalHeight As Integer = origImage.Height
        Dim percentWidth As Single = newSize.Width / originalWidth
        Dim percentHeight As Single = newSize.Height / originalHeight
        Dim percent As Single = If(percentHeight < percentWidth, percentHeight, percentWidth)
        ' Assigning a Single to an Integer rounds to the nearest whole pixel.
        newWidth = originalWidth * percent
        newHeight = originalHeight * percent
      Else  'DON'T PRESERVE ASPECT RATIO.
        newWidth = newSize.Width
        newHeight = newSize.Height
      End If

      'GENERATE A NEW IMAGE OBJECT.
      Dim bmpResized As System.Drawing.Bitmap = _
                              New System.Drawing.Bitmap(newWidth, newHeight)

      'SET THE NEW IMAGE OBJECT'S RESOLUTION.
      bmpResized.SetResolution(300, _
                               300)

      ' CREATE A GRAPHICS OBJECT FROM THE NEW IMAGE.
      Dim g As System.Drawing.Graphics = _
                                      Graphics.FromImage(bmpResized)

      g.CompositingQuality = System.Drawing.Drawing2D. _
                             CompositingQuality.HighQuality
      g.SmoothingMode = System.Drawing.Drawing2D. _
                             SmoothingMode.HighQuality
      g.InterpolationMode = System.Drawing.Drawing2D. _
                             InterpolationMode.HighQualityBicubic
      Dim bmpRect As New Drawing.Rectangle(0, 0, newWidth, newHeight)

      'DRAW THE ORIGINAL IMAGE ONTO THE NEW BITMAP USING THE SMOOTHING
      'AND INTERPOLATION SETTINGS DETERMINED ABOVE.
      g.DrawImage(origImage, bmpRect)

      ' The resized bitmap goes through a temp file and is reloaded because bmpResized is disposed
      ' below, so the returned image must not depend on it.
      Dim fName As String = CreateTempDirTempFile(".bmp") 'NOTE: do not delete this file
      bmpResized.Save(fName, origImage.RawFormat)

      Dim pic As New PictureBox
      pic.ImageLocation = fName
      pic.Load()
      newImage = pic.Image
      pic.Dispose()

      g.Dispose()
      bmpResized.Dispose()
    Catch ex As Exception
      ' On any failure the caller gets the original image unchanged.
      newImage = origImage
      Call Beep()
    End Try
    Return newImage
  End Function
  ''' <summary>
  ''' getSet is fixed at "480", so the cap is 480x320. The other keys map to the listed sizes, and
  ''' any unknown key gives 0x0, which turns the cap off.
  ''' </summary>
  Private Sub ImageResizeValues(ByRef imgWidth As Integer, ByRef imgHeight As Integer)
    Dim getSet As String = "480"
    Try
      Select Case getSet
        Case "320"  '320x200
          imgWidth = 320
          imgHeight = 200
        Case "480"  '480x320
          imgWidth = 480
          imgHeight = 320
        Case "640"  '640x480
          imgWidth = 640
          imgHeight = 480
        Case "800"  '800x600
          imgWidth = 800
          imgHeight = 600
        Case "1024"  '1024x768
          imgWidth = 1024
          imgHeight = 768
        Case Else
          imgWidth = 0
          imgHeight = 0
      End Select
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub
  ''' <summary>
  ''' On Error Resume Next lets every reset line run even if an earlier one fails. It raises no
  ''' events; callers that need them raise them.
  ''' </summary>
  Friend Sub ClearImage()
    On Error Resume Next
    picImage.Image = Nothing
    picMeasure.Image = Nothing
    _imageFileName = ""
    btnShowClipper.Enabled = False
  End Sub
  ''' <summary>
  ''' Any text placed in the box is read as an image path; a path that exists is loaded as a user
  ''' change.
  ''' </summary>
  Private Sub txtFileName_TextChanged(sender As Object, e As EventArgs) Handles txtFileName.TextChanged
    Dim fileName As String = txtFileName.Text
    Try
      If fileName.Length > 0 Then
        ' Only the text before the first pipe is used, so "C:\a.jpg|x" becomes "C:\a.jpg".
        If fileName.Contains("|") Then fileName = fileName.Substring(0, fileName.IndexOf("|"))
        If File.Exists(fileName) Then
          _imageFileName = fileName
          btnShowClipper.Enabled = True
          LookupSettings()
          LoadSelectedImage()
          RaiseEvent _ImageChanged(False, Me.Name)
          RaiseEvent _ValueChanged(Me, Nothing)
        End If
      End If
      ' Clearing the box fires this handler again with empty text, and that call does nothing.
      txtFileName.Text = ""
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub
  ''' <summary>
  ''' When the clipboard holds no image, GetImage returns Nothing and the current file name is kept.
  ''' </summary>
  Friend Sub PasteImage()
    Try
      picMeasure.Image = My.Computer.Clipboard.GetImage
      If picMeasure.Image IsNot Nothing Then
        _imageFileName = CreateTempDirTempFile(".bmp") 'NOTE: do not delete this file
        btnShowClipper.Enabled = True
        ' Saved as a bitmap, as its .bmp name says.
        picMeasure.Image.Save(_imageFileName, System.Drawing.Imaging.ImageFormat.Bmp)
        LookupSettings()
        LoadSelectedImage()
        RaiseEvent _ImageChanged(False, Me.Name)
        RaiseEvent _ValueChanged(Me, Nothing)
      End If
    Catch ex As Exception
      Call Beep()
    End Try
  End Sub

#Region "Temp File functions"
  ''' <summary>
  ''' create a file in the temp directory or a sub folder below temp and return the name of the file
  ''' </summary>
  ''' <param name="fileExt">OPTIONAL file extension</param>
  ''' <param name="fileName">OPTIONAL file name</param>
  ''' <param name="subFolderName">Optional subfolder name (under the _TEMP folder)</param>
  ''' <returns>path and file name</returns>
  Private Function CreateTempDirTempFile(Optional ByVal fileExt As String = "",
                                        Optional fileName As String = "",
                                        Optional subFolderName As String = "") As String
    ' Returns a path in the temp folder, or in a subfolder of it, that no existing file uses. With
    ' no name given, it uses 8 characters from a new GUID and defaults the extension to .txt. It
    ' returns an empty string if an exception happens before the path is built.
    Dim tempFileName As String = ""
    Dim tempDir As String = GetTempDirectory()
    Dim fileNumber As Integer = 0
    Try
      If subFolderName.Length > 0 Then
        tempDir &= subFolderName & "\"
      End If
      ' The subfolder is created here because GetTempDirectory only creates the base folder.
      If Not Directory.Exists(tempDir) Then Directory.CreateDirectory(tempDir)

      'verify formatting of input values
      If fileExt.Length > 0 Then
        If Not fileExt.StartsWith(".") Then fileExt = "." & fileExt
      End If
      If fileName.Length = 0 Then
        ' Upper-cased with dashes removed, so the first 8 characters are hex digits.
        Dim workString As String = Guid.NewGuid().ToString().ToUpper()
        workString = workString.Replace("-", "")
        If fileExt.Length = 0 Then fileExt = ".txt"
        fileName = workString.Substring(0, 8)
      Else
        If fileName.Contains(":\") Then
          fileName = Path.GetFileNameWithoutExtension(fileName)
        End If
      End If

      'build the path and file name
      If fileName.ToLower.EndsWith(fileExt.ToLower) Then
        ' A name that already ends in the extension is not given it a second time.
        tempFileName = tempDir & fileName
      Else
        tempFileName = tempDir & fileName & fileExt
      End If

      'loop until can assure file name uniqueness - to be extra careful
      While File.Exists(tempFileName)
        ' If ABCD1234.bmp exists, the next attempt is ABCD1234_1.bmp, then ABCD1234_2.bmp.
        fileNumber += 1
        tempFileName = tempDir & fileName & "_" & fileNumber.ToString & fileExt
      End While
    Catch ex As Exception
      Call Beep()
    End Try

    Return tempFileName
  End Function

  ''' <summary>
  ''' determine the temp directory path for miscellaneous files
  ''' </summary>
  Private Function GetTempDirectory() As String
    ' The folder is Documents\<assembly name>\_temp\ and is created if missing; the field _tempDir
    ' and every temp file name are built from it.
    Dim tmpDir As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" &
                My.Application.Info.AssemblyName & "\_temp\"
    Try
      'path has to exist before writing files
      If Not Directory.Exists(tmpDir) Then Directory.CreateDirectory(tmpDir)
    Catch ex As Exception
      Call Beep()
    End Try
    Return tmpDir
  End Function
#End Region
End Class
