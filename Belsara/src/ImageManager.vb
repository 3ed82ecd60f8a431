''' <summary>
''' Bilder, die in den Aplikationen verwendet werden. Stehen als Hashtable zur Verfügung. 
''' </summary>
Public Class ImageManager
    Implements IDisposable

    ''' <summary>
    ''' Maps a lower-case symbol name (file name without extension) to its Image, including the
    ''' rotated copies added below.
    ''' </summary>
    Private _images As Hashtable = Nothing

#Region "Construction and Destruction"
    ''' <summary>
    ''' Creates a new instance of ImageManager class. 
    ''' Loads also all images from disc and stores it in a hashtable. 
    ''' </summary>
    Public Sub New()
        _images = New Hashtable()
        ' Only PNG files exactly one level below this folder are read. If the folder is missing,
        ' GetDirectories throws and construction fails. The paths found are handed to the image
        ' decoder as they are, so they are joined with the system's own separator. The program's
        ' folder is taken from the application domain, the same folder as StartupPath unless a test
        ' host runs the program's code.
        Dim folder As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Pictures")
        Dim subfolders As String()
        Dim file As String
        Dim img As Image = Nothing
        Dim rotated As Image

        '1st level is objects
        'On 2nd level are actions
        subfolders = System.IO.Directory.GetDirectories(folder)
        For Each subfolder As String In subfolders 'Objects

            For Each file In System.IO.Directory.GetFiles(subfolder)
                If System.IO.Path.GetExtension(file).ToLower = ".png" Then
                    'Only use pngs for symbols
                    Try
                        ' If a file fails to load, or its name is already taken in another
                        ' subfolder, a warning is shown and loading goes on. The first image with
                        ' that name is kept.
                        img = Image.FromFile(file)
                        ' The Tag holds the same key as the table, so an image taken out of it
                        ' still knows its name.
                        img.Tag = System.IO.Path.GetFileNameWithoutExtension(file).ToLower
                        _images.Add(System.IO.Path.GetFileNameWithoutExtension(file).ToLower, img)
                    Catch ex As Exception
                        MessageBox.Show(file & vbCrLf & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                End If
            Next
        Next

        rotated = Nothing

        'Rotate now the symbols
        img = DirectCast(_images("branch_left"), Image)
        ' Each rotation works on a clone so the left source stays unchanged. RotateFlip turns
        ' clockwise: 90 gives top, 180 right, 270 bottom.
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate90FlipNone)
        _images.Add("branch_top", rotated)
        DirectCast(_images("branch_top"), Image).Tag = "branch_top"
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate180FlipNone)
        _images.Add("branch_right", rotated)
        DirectCast(_images("branch_right"), Image).Tag = "branch_right"
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate270FlipNone)
        _images.Add("branch_bottom", rotated)
        DirectCast(_images("branch_bottom"), Image).Tag = "branch_bottom"

        img = DirectCast(_images("tees_left"), Image)
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate90FlipNone)
        _images.Add("tees_top", rotated)
        DirectCast(_images("tees_top"), Image).Tag = "tees_top"
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate180FlipNone)
        _images.Add("tees_right", rotated)
        DirectCast(_images("tees_right"), Image).Tag = "tees_right"
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate270FlipNone)
        _images.Add("tees_bottom", rotated)
        DirectCast(_images("tees_bottom"), Image).Tag = "tees_bottom"

        img = DirectCast(_images("triple_left"), Image)
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate90FlipNone)
        _images.Add("triple_top", rotated)
        DirectCast(_images("triple_top"), Image).Tag = "triple_top"
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate180FlipNone)
        _images.Add("triple_right", rotated)
        DirectCast(_images("triple_right"), Image).Tag = "triple_right"
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate270FlipNone)
        _images.Add("triple_bottom", rotated)
        DirectCast(_images("triple_bottom"), Image).Tag = "triple_bottom"

        img = DirectCast(_images("reducer_left"), Image)
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate90FlipNone)
        _images.Add("reducer_top", rotated)
        DirectCast(_images("reducer_top"), Image).Tag = "reducer_top"
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate180FlipNone)
        _images.Add("reducer_right", rotated)
        DirectCast(_images("reducer_right"), Image).Tag = "reducer_right"
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate270FlipNone)
        _images.Add("reducer_bottom", rotated)
        DirectCast(_images("reducer_bottom"), Image).Tag = "reducer_bottom"

        'Rotate now the handlelement
        img = DirectCast(_images("cleanless_pipingkit"), Image)
        rotated = DirectCast(img.Clone, Image)
        rotated.RotateFlip(RotateFlipType.Rotate90FlipNone)
        _images.Add("cleanless_pipingkit_left", rotated)
        DirectCast(_images("cleanless_pipingkit_left"), Image).Tag = "cleanless_pipingkit_left"
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' Ereignisse erkennen

    ''' <summary>
    ''' Disposes all loaded images
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' After this, Images returns Nothing, and Contains and GetImage throw.
                _images.Clear()
                _images = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Disposes this object
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns a hashtable with all images
    ''' </summary>
    Public ReadOnly Property Images As Hashtable
        Get
            ' Returns the live table, not a copy, so changes made by callers affect all later
            ' lookups.
            Return _images
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns if hashtable contains the image with name imageName
    ''' </summary>
    ''' <param name="imageName"></param>
    Public Function Contains(imageName As String) As Boolean
        ' Keys are stored lower-case and compared case-sensitively, so pass lower-case names.
        Contains = _images.Contains(imageName)
    End Function

    ''' <summary>
    ''' Returns the image Name from hashtable or an exclamation icon if not found
    ''' </summary>
    ''' <param name="imageName"></param>
    Public Function GetImage(imageName As String) As Image
        ' Never returns Nothing. Use Contains to tell a missing symbol from the placeholder.
        If _images.Contains(imageName) Then
            Return DirectCast(_images(imageName), Image)
        Else
            Return Properties.Resources.exclamation
        End If
    End Function
#End Region
End Class
