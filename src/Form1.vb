' Builds a level editor. Each level object is a Placement whose bitmap is assembled from tiled
' piece images and shown in its own PictureBox inside Panel1. One shared Overlay PictureBox sits
' over the selected placement, draws its outline and resize bars, and takes its mouse input. A
' mouse-down sets a mode flag; Timer1 applies that move or resize every tick until any MouseUp
' clears it, and Timer2 hit-tests the bars while idle. Each size or property change runs DrawImage
' and then SelectObject, which rebuilds the overlay, the bar offsets and the context menu. Levels
' are saved to and loaded from a line-based text file whose coordinates are relative to the level
' frame.
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' One level object. Name picks the drawing and behaviour branch everywhere. Because this is a
    ''' Structure, it is edited in place through Placements(i). A local copy would not change the
    ''' array, but the copy still shares the same SizeY array, which is why DuplicateObject clones
    ''' SizeY.
    ''' </summary>
    Private Structure Placement
        Public Name As String
        Public Picture As PictureBox
        ''' <summary>
        ''' Number of middle columns; only the Music Land branches read it.
        ''' </summary>
        Public SizeX As Integer
        ''' <summary>
        ''' Per-section counts: Music Land keeps its rows in element 0, Recorder keeps one count per
        ''' section, and Flute Tree keeps its repeated middle pieces in element 0.
        ''' </summary>
        Public SizeY() As Integer
        ''' <summary>
        ''' 1 draws the ridge piece; only the Recorder branches read it.
        ''' </summary>
        Public HasRidge As Integer
        ''' <summary>
        ''' Recorder ending 0 to 4, shown in the menu as Type 1 to Type 5 and used directly as an
        ''' index into EndTypeItems.
        ''' </summary>
        Public EndType As Integer
        ''' <summary>
        ''' Index in Placements of the land this placement is tied to, or -1. DeleteObject remaps it
        ''' when indexes shift.
        ''' </summary>
        Public LockedIndex As Integer
        ''' <summary>
        ''' Column slot on the host land; Timer1 and NextFreeSpace keep slots at least three apart.
        ''' </summary>
        Public LockedDisplacement As Integer
    End Structure
    ''' <summary>
    ''' Piece images are indexed by file number minus one. Form1_Load fills them, and DrawImage and
    ''' SelectObject index them by piece number.
    ''' </summary>
    Private Rayman() As Image = {}
    Private MusicLand1() As Image = {}
    Private Recorder1() As Image = {}
    Private FluteTree1() As Image = {}
    Private TrebleClef As Image

    ''' <summary>
    ''' Index 0 holds the start placement created in Form1_Load. DeleteObject refuses index 0, and
    ''' OpenFile and NewFile shrink the array back to that one entry.
    ''' </summary>
    Private Placements() As Placement = {}
    ''' <summary>
    ''' Shared overlay laid exactly over the selected placement; it shows a copy of that image plus
    ''' border and bars, and gets mouse down, move, up and the context menu.
    ''' </summary>
    Private WithEvents Overlay As New PictureBox
    Private WithEvents TheMenu As New ContextMenuStrip
    ''' <summary>
    ''' Kept for the whole session; SelectObject re-adds it to TheMenu each time a Recorder is
    ''' selected.
    ''' </summary>
    Private WithEvents ChangeEnding As New ToolStripMenuItem("Change Ending")
    Private EndTypeItems() As ToolStripMenuItem = {}
    ''' <summary>
    ''' Pixel offsets inside the overlay of the vertical bars (X) and horizontal bars (Y);
    ''' SelectObject rebuilds them and Timer2 hit-tests them.
    ''' </summary>
    Private DragXSize() As Integer = {}
    Private DragYSize() As Integer = {}
    ''' <summary>
    ''' Mode flags: addstate 1 while a new list item follows the mouse; movestate 1 for a free move
    ''' and 2 for a tree sliding along its land; dragstate 1 for a width drag and 2 for a height
    ''' drag. MouseReleased clears all three.
    ''' </summary>
    Private addstate As Integer = 0
    Private movestate As Integer = 0
    Private dragstate As Integer = 0
    ''' <summary>
    ''' Grab offset between the pointer and the picture's top-left, so a moved piece does not jump
    ''' to the pointer.
    ''' </summary>
    Private MouseDisplacementX As Integer = 0
    Private MouseDisplacementY As Integer = 0
    ''' <summary>
    ''' Reference positions for snapped drags, advanced by the whole tiles used each tick. These
    ''' have no type, so the arithmetic on them is late-bound.
    ''' </summary>
    Private MouseXBeforeDrag = 0
    Private MouseYBeforeDrag = 0
    Private SelectedIndex As Integer = -1
    ''' <summary>
    ''' 0 draws the left image and saves "Left"; any other value draws the right image and saves
    ''' "Right".
    ''' </summary>
    Private RaymanDirection As Integer = 1
    ''' <summary>
    ''' 0 means no bar, 1 a vertical bar (width), 2 a horizontal bar (height). DragBarNum is the
    ''' matching index in DragXSize or DragYSize; for a Recorder it selects the section.
    ''' </summary>
    Private MouseOverDragBar As Integer = 0
    Private DragBarNum As Integer = 0
    ''' <summary>
    ''' Set on the first Delete key down and cleared on key up, so a held key deletes only once.
    ''' </summary>
    Private Deleting As Integer = 0
    ''' <summary>
    ''' Empty until a file is saved or opened; while empty, Save asks for a path.
    ''' </summary>
    Private SavePath As String = ""
    ''' <summary>
    ''' Re-entrancy guard for the radio-style handling of ListView1 check boxes.
    ''' </summary>
    Private Checking As Integer = 0
    Private WithEvents Timer1 As New Timer

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Load In Rayman Images
        Array.Resize(Rayman, 2)
        ' Index 0 is drawn and saved as the left-facing direction, index 1 as the right-facing
        ' one.
        Rayman(0) = Image.FromFile(Application.StartupPath & "/Images/RaymanL.png")
        Rayman(1) = Image.FromFile(Application.StartupPath & "/Images/RaymanR.png")

        'Load In Music Land Images
        Array.Resize(MusicLand1, 9)
        For i = 0 To 8
            ' Files are numbered from 1, so piece i comes from file i + 1; DrawImage arranges
            ' these nine pieces as a 3x3 grid.
            MusicLand1(i) = Image.FromFile(Application.StartupPath & "/Images/Land/MusicLand1-" & (i + 1).ToString & ".png")
        Next
        'Load In Recorder Images
        Array.Resize(Recorder1, 7)
        For i = 0 To 6
            Recorder1(i) = Image.FromFile(Application.StartupPath & "/Images/Land/Recorder1-" & (i + 1).ToString & ".png")
        Next
        'Load In Flute Tree Images
        Array.Resize(FluteTree1, 3)
        For i = 0 To 2
            FluteTree1(i) = Image.FromFile(Application.StartupPath & "/Images/Land/FluteTree1-" & (i + 1).ToString & ".png")
        Next
        'Load In Other Images
        TrebleClef = Image.FromFile(Application.StartupPath & "/Images/Other/TrebleClef.png")


        'Add Background Images
        ListView1.LargeImageList = New ImageList
        ' Thumbnails are scaled by the ImageList to 120x80.
        ListView1.LargeImageList.ImageSize = New Size(120, 80)
        ListView1.LargeImageList.ColorDepth = ColorDepth.Depth32Bit
        ' Add order fixes the item indexes: "Music 1" ends up at index 6, which NewFile also
        ' checks.
        AddBackground("Cave 2")
        AddBackground("Cave 3")
        AddBackground("Cave 6")
        AddBackground("Image 1")
        AddBackground("Jungle 1")
        AddBackground("Jungle 2")
        AddBackground("Music 1")
        AddBackground("Music 3")
        AddBackground("Music 4")
        'Check Default Background
        ListView1.Items(6).Checked = True

        'Add Land Images
        ListView3.LargeImageList = New ImageList
        ListView3.LargeImageList.ImageSize = New Size(60, 60)
        ListView3.LargeImageList.ColorDepth = ColorDepth.Depth32Bit
        ListView3.Items.Add("Music Land 1")
        ' Only the list thumbnails come from these files; drawing uses the arrays loaded above.
        ListView3.LargeImageList.Images.Add("Music Land 1", Image.FromFile(Application.StartupPath & "/Images/Land/MusicLand1-5.png"))
        ListView3.Items(0).ImageKey = "Music Land 1"
        ListView3.Items.Add("Recorder 1")
        ListView3.LargeImageList.Images.Add("Recorder 1", Image.FromFile(Application.StartupPath & "/Images/Land/Recorder1.png"))
        ListView3.Items(1).ImageKey = "Recorder 1"

        'Add Other Images
        ListView4.LargeImageList = New ImageList
        ListView4.LargeImageList.ImageSize = New Size(60, 60)
        ListView4.LargeImageList.ColorDepth = ColorDepth.Depth32Bit
        ListView4.Items.Add("Treble Clef")
        ListView4.LargeImageList.Images.Add("Treble Clef", Image.FromFile(Application.StartupPath & "/Images/Other/TrebleClef.png"))
        ListView4.Items(0).ImageKey = "Treble Clef"

        'Add Pan Buttons
        Button1.Parent = Me
        Button2.Parent = Me
        Button3.Parent = Me
        Button4.Parent = Me

        'Set location for pan buttons
        Button1.Location = New Point(Panel1.Location.X + 12, (Panel1.Location.Y + Panel1.Size.Height) - 62)
        Button2.Location = New Point((Panel1.Location.X + Panel1.Size.Width) - 112, (Panel1.Location.Y + Panel1.Size.Height) - 62)
        Button3.Location = New Point((Panel1.Location.X + Panel1.Size.Width) - 62, Panel1.Location.Y + 12)
        Button4.Location = New Point((Panel1.Location.X + Panel1.Size.Width) - 62, (Panel1.Location.Y + Panel1.Size.Height) - 112)
        Button1.BringToFront()
        Button2.BringToFront()
        Button3.BringToFront()
        Button4.BringToFront()

        'Set Overlay Menu
        Overlay.ContextMenuStrip = TheMenu

        'Set Menu Items
        Array.Resize(EndTypeItems, 5)
        For i = 0 To 4
            EndTypeItems(i) = New ToolStripMenuItem("Type " & (i + 1).ToString)
            ChangeEnding.DropDownItems.Add(EndTypeItems(i))
        Next
        ' Matches the default EndType 1 that NewPlacement gives a new Recorder.
        EndTypeItems(1).Checked = True

        'Add Overlay to Panel1
        Panel1.Controls.Add(Overlay)
        ' Kept behind the pieces until the first SelectObject brings it to the front.
        Overlay.SendToBack()

        'Create Beginning Placement
        NewPlacement(False, "Rayman", , , , , , )
        Placements(0).Picture.Location = New Point(PictureBox1.Location.X + 50, PictureBox1.Location.Y + 50)
        ' NewPlacement has already placed the overlay; it must follow again because the start
        ' placement was just moved.
        Overlay.Location = Placements(SelectedIndex).Picture.Location
        UpdatePropertiesLabel(SelectedIndex)

        'Size the level frame from the size boxes, after the form's scaling has resized it
        TextBox2_TextChanged(TextBox2, EventArgs.Empty)
        TextBox3_TextChanged(TextBox3, EventArgs.Empty)

        'Start Timer
        Timer1.Interval = 10
        ' Ten-millisecond ticks drive every move and resize mode.
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' The thumbnail file name is the display name with spaces removed (for example "Cave 2" reads
    ''' Cave2.png), while the image key is the display name.
    ''' </summary>
    Private Sub AddBackground(name As String)
        ListView1.Items.Add(name)
        ListView1.LargeImageList.Images.Add(name, Image.FromFile(Application.StartupPath & "/Images/Backgrounds/" & name.Replace(" ", "") & ".png"))
        ListView1.Items(ListView1.Items.Count - 1).ImageKey = name
    End Sub

    ''' <summary>
    ''' Makes ListView1 behave like radio buttons. Any check change clears every item and then
    ''' checks the item that raised the event. Checking blocks the nested ItemChecked events raised
    ''' by this loop. Unchecking the only checked item re-checks it, so one item stays checked after
    ''' every change.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If Checking = 0 Then
            Checking = 1
            For i = 0 To ListView1.Items.Count - 1
                ListView1.Items(i).Checked = False
            Next
            ListView1.Items(e.Item.Index).Checked = True
            Checking = 0
        End If
    End Sub

    ''' <summary>
    ''' Appends a placement, renders it, adds it to Panel1 and selects it. The fields must be set
    ''' before DrawImage reads them by index. SelectedIndex must be set before UpdateLocation, which
    ''' moves the selected placement. SelectObject runs last so the overlay matches the new image.
    ''' </summary>
    Private Sub NewPlacement(ByVal FromListView As Boolean, ByVal name As String, Optional sizex As Integer = -1, Optional sizey() As Integer = Nothing, Optional hasridge As Integer = 1, Optional endtype As Integer = 1, Optional lockedindex As Integer = -1, Optional lockeddisplacement As Integer = -1)
        Array.Resize(Placements, Placements.Length + 1)
        ' Resets the new element to default values before its fields are filled.
        Placements(Placements.Length - 1) = Nothing
        Placements(Placements.Length - 1).Name = name
        Placements(Placements.Length - 1).SizeX = sizex
        If sizey Is Nothing Then
            ' An empty array instead of Nothing lets SelectObject, SaveFile and DrawImage read
            ' SizeY.Length for any kind of placement.
            sizey = {}
        End If
        Placements(Placements.Length - 1).SizeY = sizey
        Placements(Placements.Length - 1).HasRidge = hasridge
        Placements(Placements.Length - 1).EndType = endtype
        Placements(Placements.Length - 1).LockedIndex = lockedindex
        Placements(Placements.Length - 1).LockedDisplacement = lockeddisplacement
        Placements(Placements.Length - 1).Picture = New PictureBox
        Dim NewImage As Bitmap = DrawImage(Placements.Length - 1)
        Placements(Placements.Length - 1).Picture.Image = NewImage
        Placements(Placements.Length - 1).Picture.Size = NewImage.Size
        Panel1.Controls.Add(Placements(Placements.Length - 1).Picture)
        Placements(Placements.Length - 1).Picture.BringToFront()
        SelectedIndex = Placements.Length - 1
        If FromListView Then
            ' Puts the new piece under the pointer. MouseReleased left the grab offset at 0, so
            ' the piece's top-left lands on the pointer.
            UpdateLocation()
        End If
        SelectObject(Placements.Length - 1)
    End Sub

    ''' <summary>
    ''' Renders a placement's bitmap from its pieces according to Name; an unknown name gives a
    ''' blank 1x1 bitmap. The caller owns the returned bitmap and disposes the old one.
    ''' </summary>
    Private Function DrawImage(index As Integer) As Bitmap
        Dim NewImage As New Bitmap(1, 1)
        Dim NewGraphic As Graphics = Graphics.FromImage(NewImage)

        If Placements(index).Name = "Rayman" Then
            NewImage = New Bitmap(Rayman(0).Width, Rayman(0).Height)
            NewGraphic = Graphics.FromImage(NewImage)
            If RaymanDirection = 0 Then
                NewGraphic.DrawImage(Rayman(0), New Point(0, 0))
            Else
                NewGraphic.DrawImage(Rayman(1), New Point(0, 0))
            End If
        ElseIf Placements(index).Name = "Music Land 1" Then
            ' Music Land is a 3x3 grid. The left column uses pieces 0, 1 and 2, each of the SizeX
            ' middle columns uses 3, 4 and 5, and the right column uses 6, 7 and 8. Rows are top,
            ' SizeY(0) middles and bottom. Example: SizeX 2 with SizeY {1} gives 4 columns by 3
            ' rows, so 12 pieces.
            NewImage = New Bitmap((MusicLand1(0).Width + (MusicLand1(3).Width * Placements(index).SizeX)) + MusicLand1(6).Width, (MusicLand1(0).Height + (MusicLand1(1).Height * Placements(index).SizeY(0))) + MusicLand1(2).Height)
            NewGraphic = Graphics.FromImage(NewImage)
            NewGraphic.DrawImage(MusicLand1(0), New Point(0, 0))
            ' Positions use only w0 and w3 across and h0 and h1 down, so pieces in one column
            ' share a width and pieces in one row share a height.
            For z = 0 To Placements(index).SizeY(0) - 1
                NewGraphic.DrawImage(MusicLand1(1), New Point(0, MusicLand1(0).Height + (MusicLand1(1).Height * z)))
            Next
            NewGraphic.DrawImage(MusicLand1(2), New Point(0, MusicLand1(0).Height + (MusicLand1(1).Height * Placements(index).SizeY(0))))
            ' Each middle column is drawn top piece 3, then SizeY(0) fill pieces 4, then bottom
            ' piece 5.
            For x = 0 To Placements(index).SizeX - 1
                NewGraphic.DrawImage(MusicLand1(3), New Point(MusicLand1(0).Width + (MusicLand1(3).Width * x), 0))
                For y = 0 To Placements(index).SizeY(0) - 1
                    NewGraphic.DrawImage(MusicLand1(4), New Point(MusicLand1(0).Width + (MusicLand1(3).Width * x), MusicLand1(0).Height + (MusicLand1(1).Height * y)))
                Next
                NewGraphic.DrawImage(MusicLand1(5), New Point(MusicLand1(0).Width + (MusicLand1(3).Width * x), MusicLand1(0).Height + (MusicLand1(1).Height * Placements(index).SizeY(0))))
            Next
            NewGraphic.DrawImage(MusicLand1(6), New Point(MusicLand1(0).Width + (MusicLand1(3).Width * Placements(index).SizeX), 0))
            For z = 0 To Placements(index).SizeY(0) - 1
                NewGraphic.DrawImage(MusicLand1(7), New Point(MusicLand1(0).Width + (MusicLand1(3).Width * Placements(index).SizeX), MusicLand1(0).Height + (MusicLand1(1).Height * z)))
            Next
            NewGraphic.DrawImage(MusicLand1(8), New Point(MusicLand1(0).Width + (MusicLand1(3).Width * Placements(index).SizeX), MusicLand1(0).Height + (MusicLand1(1).Height * Placements(index).SizeY(0))))
        ElseIf Placements(index).Name = "Recorder 1" Then
            ' Recorder uses two passes: the height is summed first, then the pieces are drawn
            ' top-down in the same order. A change to one pass must be mirrored in the other, or
            ' pieces get clipped or leave a gap.
            Dim temp As Integer = Recorder1(0).Height
            If Placements(index).HasRidge = 1 Then
                temp += Recorder1(5).Height
            End If
            ' Sections after the first each add a joint (pieces 4 and 2) and their own run of
            ' piece 1.
            temp += Recorder1(1).Height * Placements(index).SizeY(0)
            For y = 1 To Placements(index).SizeY.Length - 1
                temp += Recorder1(2).Height + Recorder1(4).Height
                temp += Recorder1(1).Height * Placements(index).SizeY(y)
            Next
            ' Endings: 0 adds piece 3; 1 adds 2 then 3; 2 adds 6; 3 adds 2 then 6; 4 adds 4 then
            ' 6. Any other value adds nothing.
            If Placements(index).EndType = 0 Then
                temp += Recorder1(3).Height
            ElseIf Placements(index).EndType = 1 Then
                temp += Recorder1(2).Height + Recorder1(3).Height
            ElseIf Placements(index).EndType = 2 Then
                temp += Recorder1(6).Height
            ElseIf Placements(index).EndType = 3 Then
                temp += Recorder1(2).Height + Recorder1(6).Height
            ElseIf Placements(index).EndType = 4 Then
                temp += Recorder1(4).Height + Recorder1(6).Height
            End If
            ' Example with the list defaults {1,2}, ridge on and type 1: the height is h0 + h5 +
            ' h1, plus h4 + h2 + 2·h1, plus h2 + h3.
            NewImage = New Bitmap(Recorder1(0).Width, temp)
            NewGraphic = Graphics.FromImage(NewImage)
            ' The height variable is reused here as the drawing cursor.
            temp = 0
            NewGraphic.DrawImage(Recorder1(0), New Point(0, 0))
            temp += Recorder1(0).Height
            If Placements(index).HasRidge = 1 Then
                NewGraphic.DrawImage(Recorder1(5), New Point(0, temp))
                temp += Recorder1(5).Height
            End If
            For z = 0 To Placements(index).SizeY(0) - 1
                NewGraphic.DrawImage(Recorder1(1), New Point(0, temp))
                temp += Recorder1(1).Height
            Next
            For z = 1 To Placements(index).SizeY.Length - 1
                NewGraphic.DrawImage(Recorder1(4), New Point(0, temp))
                temp += Recorder1(4).Height
                NewGraphic.DrawImage(Recorder1(2), New Point(0, temp))
                temp += Recorder1(2).Height
                For i = 0 To Placements(index).SizeY(z) - 1
                    NewGraphic.DrawImage(Recorder1(1), New Point(0, temp))
                    temp += Recorder1(1).Height
                Next
            Next
            If Placements(index).EndType = 0 Then
                NewGraphic.DrawImage(Recorder1(3), New Point(0, temp))
                temp += Recorder1(3).Height
            ElseIf Placements(index).EndType = 1 Then
                NewGraphic.DrawImage(Recorder1(2), New Point(0, temp))
                temp += Recorder1(2).Height
                NewGraphic.DrawImage(Recorder1(3), New Point(0, temp))
                temp += Recorder1(3).Height
            ElseIf Placements(index).EndType = 2 Then
                NewGraphic.DrawImage(Recorder1(6), New Point(0, temp))
                temp += Recorder1(6).Height
            ElseIf Placements(index).EndType = 3 Then
                NewGraphic.DrawImage(Recorder1(2), New Point(0, temp))
                temp += Recorder1(2).Height
                NewGraphic.DrawImage(Recorder1(6), New Point(0, temp))
                temp += Recorder1(6).Height
            ElseIf Placements(index).EndType = 4 Then
                NewGraphic.DrawImage(Recorder1(4), New Point(0, temp))
                temp += Recorder1(4).Height
                NewGraphic.DrawImage(Recorder1(6), New Point(0, temp))
                temp += Recorder1(6).Height
            End If
        ElseIf Placements(index).Name = "Flute Tree 1" Then
            ' Flute Tree is piece 0, then SizeY(0) copies of piece 1, then piece 2 drawn 15 px
            ' higher so it overlaps what is above. The height is reduced by the same 15. With
            ' SizeY {0}, piece 2 overlaps the bottom 15 px of piece 0.
            Dim temp As Integer = FluteTree1(0).Height
            For z = 0 To Placements(index).SizeY(0) - 1
                temp += FluteTree1(1).Height
            Next
            temp += FluteTree1(2).Height - 15
            NewImage = New Bitmap(FluteTree1(0).Width, temp)
            NewGraphic = Graphics.FromImage(NewImage)
            temp = 0
            NewGraphic.DrawImage(FluteTree1(0), New Point(0, 0))
            temp += FluteTree1(0).Height
            For y = 0 To Placements(index).SizeY(0) - 1
                NewGraphic.DrawImage(FluteTree1(1), New Point(0, temp))
                temp += FluteTree1(1).Height
            Next
            NewGraphic.DrawImage(FluteTree1(2), New Point(0, temp - 15))
        ElseIf Placements(index).Name = "Treble Clef" Then
            NewImage = New Bitmap(TrebleClef.Width, TrebleClef.Height)
            NewGraphic = Graphics.FromImage(NewImage)
            NewGraphic.DrawImage(TrebleClef, New Point(0, 0))
        End If
        ' Only the Graphics object from the chosen branch is disposed here.
        NewGraphic.Dispose()
        NewGraphic = Nothing

        Return NewImage
    End Function

    Private Sub ListView3_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles ListView3.ItemDrag
        Dim MyItem As ListViewItem = e.Item
        If MyItem.Text = "Music Land 1" Then
            ' A new Music Land starts with 1 column and 1 row. A new Recorder starts with two
            ' sections of 1 and 2 segments, ridge on and ending 1 from NewPlacement's defaults.
            NewPlacement(True, MyItem.Text, 1, {1})
        End If
        If MyItem.Text = "Recorder 1" Then
            NewPlacement(True, MyItem.Text, , {1, 2})
        End If
        ' addstate 1 makes Timer1 keep the new piece under the pointer until a MouseUp ends the
        ' drag.
        addstate = 1
    End Sub
    Private Sub ListView4_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles ListView4.ItemDrag
        Dim MyItem As ListViewItem = e.Item
        If MyItem.Text = "Treble Clef" Then
            NewPlacement(True, MyItem.Text, , , , , , )
        End If
        addstate = 1
    End Sub

    ''' <summary>
    ''' Rebuilds the overlay for the placement at index: a copy of its image with border and drag
    ''' bars, the bar offsets, the context menu and the Edit menu states. It then makes that index
    ''' the selection.
    ''' </summary>
    Private Sub SelectObject(index As Integer)
        Overlay.SuspendLayout()
        Dim NewImage As New Bitmap(Placements(index).Picture.Image.Width, Placements(index).Picture.Image.Height)
        ' The overlay is resized before the border is drawn, because the lines use Overlay.Width
        ' and Height.
        Overlay.Size = Placements(index).Picture.Size
        Dim NewGraphic As Graphics = Graphics.FromImage(NewImage)
        Dim DragBarPen As New Pen(Color.DarkCyan, 2)
        NewGraphic.DrawImage(Placements(index).Picture.Image, New Point(0, 0))
        NewGraphic.DrawLine(Pens.Black, 0, 0, Overlay.Width - 1, 0)
        NewGraphic.DrawLine(Pens.Black, 0, 0, 0, Overlay.Height - 1)
        NewGraphic.DrawLine(Pens.Black, Overlay.Width - 1, 0, Overlay.Width - 1, Overlay.Height - 1)
        NewGraphic.DrawLine(Pens.Black, 0, Overlay.Height - 1, Overlay.Width - 1, Overlay.Height - 1)
        Overlay.BringToFront()
        If Placements(index).Name = "Music Land 1" Then
            ' Music Land gets one vertical bar 2 px inside the right edge for width and one
            ' horizontal bar 2 px above the bottom for height.
            Array.Resize(DragXSize, 1)
            Array.Resize(DragYSize, 1)
            DragXSize(0) = Overlay.Width - 2
            NewGraphic.DrawLine(DragBarPen, Overlay.Width - 2, 0, Overlay.Width - 2, Overlay.Height - 1)
            DragYSize(0) = Overlay.Height - 2
            NewGraphic.DrawLine(DragBarPen, 0, Overlay.Height - 2, Overlay.Width - 1, Overlay.Height - 2)
        ElseIf Placements(index).Name = "Recorder 1" Then
            Array.Resize(DragXSize, 0)
            Array.Resize(DragYSize, Placements(index).SizeY.Length)
            ' Recorder gets one horizontal bar per section, at the bottom of that section's run of
            ' piece 1. It follows DrawImage's accumulation: after each run, the cursor skips the
            ' joint pieces 2 and 4. Example, {1,2} with ridge: bar 0 at h0+h5+h1−2, bar 1 at
            ' h0+h5+h1+h2+h4+2·h1−2.
            Dim temp As Integer = Recorder1(0).Height
            If Placements(index).HasRidge = 1 Then
                temp += Recorder1(5).Height
            End If
            For i = 0 To DragYSize.Length - 1
                temp += Recorder1(1).Height * Placements(index).SizeY(i)
                DragYSize(i) = temp - 2
                NewGraphic.DrawLine(DragBarPen, 0, temp - 2, Overlay.Width - 1, temp - 2)
                temp += Recorder1(2).Height + Recorder1(4).Height
            Next
        ElseIf Placements(index).Name = "Flute Tree 1" Then
            Array.Resize(DragXSize, 0)
            Array.Resize(DragYSize, 1)
            ' A tree's only bar is at the bottom of piece 0; dragging it changes the number of
            ' middle pieces.
            DragYSize(0) = FluteTree1(0).Height - 2
            NewGraphic.DrawLine(DragBarPen, 0, FluteTree1(0).Height - 2, FluteTree1(0).Width - 1, FluteTree1(0).Height - 2)
        Else
            Array.Resize(DragXSize, 0)
            Array.Resize(DragYSize, 0)
        End If
        NewGraphic.Dispose()
        NewGraphic = Nothing
        DragBarPen.Dispose()
        ' The new image is set before the old one is disposed, so the overlay never holds a
        ' disposed bitmap.
        Dim OldImage As Image = Overlay.Image
        Overlay.Image = NewImage
        If OldImage IsNot Nothing Then
            OldImage.Dispose()
        End If
        Overlay.Location = Placements(index).Picture.Location

        ' Menu texts are matched word for word in TheMenu_ItemClicked, so both places must change
        ' together.
        TheMenu.Items.Clear()
        If Placements(index).Name = "Rayman" Then
            TheMenu.Items.Add("Change Direction")
        ElseIf Placements(index).Name = "Music Land 1" Then
            ' "Add Flute Tree" appears only when the land has more than two columns and
            ' NextFreeSpace finds a slot.
            If Placements(index).SizeX > 2 Then
                If NextFreeSpace(index) <> -1 Then
                    TheMenu.Items.Add("Add Flute Tree")
                End If
            End If
        ElseIf Placements(index).Name = "Recorder 1" Then
            If Placements(index).HasRidge = 0 Then
                TheMenu.Items.Add("Add Ridge")
            Else
                TheMenu.Items.Add("Remove Ridge")
            End If
            TheMenu.Items.Add(New ToolStripSeparator)
            TheMenu.Items.Add("Increase Bumps")
            ' Decrease is offered only above one section, so menu edits never leave a Recorder
            ' with no sections.
            If Placements(index).SizeY.Length > 1 Then
                TheMenu.Items.Add("Decrease Bumps")
            End If
            TheMenu.Items.Add(New ToolStripSeparator)
            TheMenu.Items.Add(ChangeEnding)
            For i = 0 To EndTypeItems.Length - 1
                EndTypeItems(i).Checked = False
            Next
            ' EndType indexes EndTypeItems directly, so a value outside 0 to 4 would fail here.
            EndTypeItems(Placements(index).EndType).Checked = True
        End If

        ' The start placement cannot be deleted or duplicated. A tree can be duplicated only while
        ' its land still has a free slot.
        If Placements(index).Name = "Rayman" Then
            DeleteToolStripMenuItem.Enabled = False
        Else
            DeleteToolStripMenuItem.Enabled = True
        End If
        If Placements(index).Name = "Rayman" Then
            DuplicateToolStripMenuItem.Enabled = False
        ElseIf Placements(index).Name = "Flute Tree 1" Then
            If NextFreeSpace(Placements(index).LockedIndex) = -1 Then
                DuplicateToolStripMenuItem.Enabled = False
            Else
                DuplicateToolStripMenuItem.Enabled = True
            End If
        Else
            DuplicateToolStripMenuItem.Enabled = True
        End If

        SelectedIndex = index
        Label1.Text = "Selected Index: " & SelectedIndex.ToString
        UpdatePropertiesLabel(SelectedIndex)
    End Sub

    Private Sub UpdatePropertiesLabel(index As Integer)
        ' Shown relative to the frame PictureBox2, the same origin SaveFile writes.
        Label2.Text = "X: " & (Placements(index).Picture.Location.X - PictureBox2.Location.X).ToString & "     Y: " & (Placements(index).Picture.Location.Y - PictureBox2.Location.Y).ToString
    End Sub

    ''' <summary>
    ''' Picks the mode from what Timer2 last found under the pointer. A bar starts a resize; a Flute
    ''' Tree body can only slide along its land; anything else moves freely with its grab offset
    ''' recorded.
    ''' </summary>
    Private Sub Overlay_MouseDown(sender As Object, e As MouseEventArgs) Handles Overlay.MouseDown
        If MouseOverDragBar = 1 Then
            Cursor.Current = Cursors.VSplit
        ElseIf MouseOverDragBar = 2 Then
            Cursor.Current = Cursors.HSplit
        End If

        If MouseOverDragBar = 1 Then
            MouseXBeforeDrag = Me.PointToClient(MousePosition).X
            dragstate = 1
        ElseIf MouseOverDragBar = 2 Then
            MouseYBeforeDrag = Me.PointToClient(MousePosition).Y
            dragstate = 2
        ElseIf Placements(SelectedIndex).Name = "Flute Tree 1" Then
            MouseXBeforeDrag = Me.PointToClient(MousePosition).X
            movestate = 2
        Else
            MouseDisplacementX = Me.PointToClient(MousePosition).X - Placements(SelectedIndex).Picture.Location.X
            ' Subtracting the MenuStrip and ToolStrip heights moves form client Y into the
            ' placements' coordinates. UpdateLocation and Timer2 subtract the same amount, so the
            ' grab offset stays consistent. X gets no offset.
            MouseDisplacementY = (Me.PointToClient(MousePosition).Y - MenuStrip1.Height - ToolStrip1.Height) - Placements(SelectedIndex).Picture.Location.Y
            movestate = 1
        End If
    End Sub

    ''' <summary>
    ''' Sets the split cursor again on each move while the pointer is over a bar.
    ''' </summary>
    Private Sub Overlay_MouseMove(sender As Object, e As MouseEventArgs) Handles Overlay.MouseMove
        If MouseOverDragBar = 1 Then
            Cursor.Current = Cursors.VSplit
        ElseIf MouseOverDragBar = 2 Then
            Cursor.Current = Cursors.HSplit
        End If
    End Sub

    ''' <summary>
    ''' New top-left is the pointer in placement coordinates minus the grab offset; it acts on
    ''' SelectedIndex and moves the overlay with it.
    ''' </summary>
    Private Sub UpdateLocation()
        Placements(SelectedIndex).Picture.Location = New Point(Me.PointToClient(MousePosition).X - MouseDisplacementX, Me.PointToClient(MousePosition).Y - MenuStrip1.Height - ToolStrip1.Height - MouseDisplacementY)
        Overlay.Location = Placements(SelectedIndex).Picture.Location
        UpdatePropertiesLabel(SelectedIndex)
    End Sub
    ''' <summary>
    ''' Redraws the selected placement after any size or property change, swaps in the new bitmap,
    ''' disposes the old one and matches the picture size. It then reselects so the overlay, bar
    ''' offsets and menu fit the new shape. It runs on every resize tick.
    ''' </summary>
    Private Sub UpdateAfterDrag()
        Dim NewImage As Bitmap = DrawImage(SelectedIndex)
        Dim OldImage As Image = Placements(SelectedIndex).Picture.Image
        Placements(SelectedIndex).Picture.Image = NewImage
        OldImage.Dispose()
        Placements(SelectedIndex).Picture.Size = NewImage.Size
        SelectObject(SelectedIndex)
    End Sub
    Private Sub Timer1_Tick() Handles Timer1.Tick
        If addstate = 1 Or movestate = 1 Then
            ' The old position is kept so every placement locked to this one moves by the same
            ' delta, keeping trees on their land.
            Dim locx = Placements(SelectedIndex).Picture.Location.X
            Dim locy = Placements(SelectedIndex).Picture.Location.Y
            UpdateLocation()
            For i = 0 To Placements.Length - 1
                If Placements(i).LockedIndex = SelectedIndex Then
                    Placements(i).Picture.Location = New Point(Placements(i).Picture.Location.X + (Placements(SelectedIndex).Picture.Location.X - locx), Placements(i).Picture.Location.Y + (Placements(SelectedIndex).Picture.Location.Y - locy))
                End If
            Next
        ElseIf movestate = 2 Then
            ' Tree slide: the tree moves in whole steps of the Music Land middle-column width.
            Dim tempsize As Integer = 0
            If Placements(SelectedIndex).Name = "Flute Tree 1" Then
                tempsize = MusicLand1(3).Width
            End If
            ' Whole steps since the reference point, truncated toward zero by cutting at the
            ' decimal point; Integer + String below converts this back to a number. Example with a
            ' 40 px column: +95 px gives 2.375, so 2; −30 px gives −0.75, so "-0" and 0.
            Dim str As String = ((Me.PointToClient(MousePosition).X - MouseXBeforeDrag) / tempsize).ToString
            Dim ind As Integer = str.IndexOf(".")
            If ind <> -1 Then
                str = str.Substring(0, ind)
            End If
            ' Keeps the slot between 0 and the host's SizeX − 3, so the tree's three-column span
            ' stays on the land.
            If Placements(SelectedIndex).LockedDisplacement + str < 0 Then
                str = -Placements(SelectedIndex).LockedDisplacement
            End If
            If Placements(SelectedIndex).LockedDisplacement + str > Placements(Placements(SelectedIndex).LockedIndex).SizeX - 3 Then
                str = Placements(Placements(SelectedIndex).LockedIndex).SizeX - 3 - Placements(SelectedIndex).LockedDisplacement
            End If
            ' Keeps at least three columns from other trees on the same land, ahead or behind.
            ' Example: a tree at slot 2 with a neighbour at 6 moving +3 would reach 5, so the step
            ' is cut to 6 − 3 − 2 = 1 and it stops at 3.
            For i = 0 To Placements.Length - 1
                If Placements(i).LockedIndex = Placements(SelectedIndex).LockedIndex And i <> SelectedIndex Then
                    If Placements(i).LockedDisplacement > Placements(SelectedIndex).LockedDisplacement Then
                        If Placements(SelectedIndex).LockedDisplacement + str > Placements(i).LockedDisplacement - 3 Then
                            str = Placements(i).LockedDisplacement - 3 - Placements(SelectedIndex).LockedDisplacement
                        End If
                    End If
                    If Placements(i).LockedDisplacement < Placements(SelectedIndex).LockedDisplacement Then
                        If Placements(SelectedIndex).LockedDisplacement + str < Placements(i).LockedDisplacement + 3 Then
                            str = Placements(i).LockedDisplacement + 3 - Placements(SelectedIndex).LockedDisplacement
                        End If
                    End If
                End If
            Next
            ' Applies the snapped move and advances the reference by the pixels used, so leftover
            ' pixels carry to the next tick; the slot is updated to match.
            Placements(SelectedIndex).Picture.Location = New Point(Placements(SelectedIndex).Picture.Location.X + (tempsize * str), Placements(SelectedIndex).Picture.Location.Y)
            Overlay.Location = Placements(SelectedIndex).Picture.Location
            UpdatePropertiesLabel(SelectedIndex)
            MouseXBeforeDrag += tempsize * str
            Placements(SelectedIndex).LockedDisplacement += str
        End If

        ' Width drag, Music Land only: the same snapping, with at least 0 columns.
        If dragstate = 1 Then
            Dim val As Integer = 0
            If Placements(SelectedIndex).Name = "Music Land 1" Then
                val = MusicLand1(3).Width
            End If
            Dim str As String = ((Me.PointToClient(MousePosition).X - MouseXBeforeDrag) / val).ToString
            Dim ind As Integer = str.IndexOf(".")
            If ind <> -1 Then
                str = str.Substring(0, ind)
            End If
            If Placements(SelectedIndex).SizeX + str < 0 Then
                str = -Placements(SelectedIndex).SizeX
            End If
            If Placements(SelectedIndex).Name = "Music Land 1" Then
                ' The land cannot shrink below any attached tree's slot + 3. Example: a tree at
                ' slot 4 keeps SizeX at 7 or more.
                For i = 0 To Placements.Length - 1
                    If Placements(i).LockedIndex = SelectedIndex Then
                        If Placements(SelectedIndex).SizeX + str < Placements(i).LockedDisplacement + 3 Then
                            str = Placements(i).LockedDisplacement + 3 - Placements(SelectedIndex).SizeX
                        End If
                    End If
                Next
            End If
            Placements(SelectedIndex).SizeX += str
            UpdateAfterDrag()
            MouseXBeforeDrag += val * str
        ElseIf dragstate = 2 Then
            ' Height drag step is one middle-piece height of the selected kind.
            Dim val As Integer = 0
            If Placements(SelectedIndex).Name = "Music Land 1" Then
                val = MusicLand1(1).Height
            ElseIf Placements(SelectedIndex).Name = "Recorder 1" Then
                val = Recorder1(1).Height
            ElseIf Placements(SelectedIndex).Name = "Flute Tree 1" Then
                val = FluteTree1(1).Height
            End If
            Dim str As String = ((Me.PointToClient(MousePosition).Y - MouseYBeforeDrag) / val).ToString
            If Placements(SelectedIndex).Name = "Flute Tree 1" Then
                ' For a tree, distance is measured upward, so moving the pointer up adds pieces.
                str = ((MouseYBeforeDrag - Me.PointToClient(MousePosition).Y) / val).ToString
            End If
            Dim ind As Integer = str.IndexOf(".")
            If ind <> -1 Then
                str = str.Substring(0, ind)
            End If
            ' The dragged count never goes below 0.
            If Placements(SelectedIndex).SizeY(DragBarNum) + str < 0 Then
                str = -Placements(SelectedIndex).SizeY(DragBarNum)
            End If
            Placements(SelectedIndex).SizeY(DragBarNum) += str
            If Placements(SelectedIndex).Name = "Flute Tree 1" Then
                ' A tree grows upward: its picture moves up by the added height so its bottom
                ' stays on the land. Example: +2 pieces moves it up by 2·h1.
                Placements(SelectedIndex).Picture.Location = New Point(Placements(SelectedIndex).Picture.Location.X, Placements(SelectedIndex).Picture.Location.Y - (str * FluteTree1(1).Height))
            End If
            UpdateAfterDrag()
            If Placements(SelectedIndex).Name = "Flute Tree 1" Then
                ' The reference moves the opposite way for a tree, because its distance is
                ' measured upward.
                MouseYBeforeDrag -= val * str
            Else
                MouseYBeforeDrag += val * str
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns to the idle state that Timer2 and MouseWheelSelect wait for before acting.
    ''' </summary>
    Private Sub MouseReleased()
        MouseDisplacementX = 0
        MouseDisplacementY = 0
        addstate = 0
        movestate = 0
        dragstate = 0
    End Sub
    ''' <summary>
    ''' Wired to many controls because the release goes to whichever control holds the mouse
    ''' capture. Examples are ListView3/4 after an item drag and Overlay after a move; any of them
    ''' ends the current mode.
    ''' </summary>
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp, PictureBox2.MouseUp, Overlay.MouseUp, MenuStrip1.MouseUp, ToolStrip1.MouseUp, Button1.MouseUp, Button2.MouseUp, Button3.MouseUp, Button4.MouseUp, ListView3.MouseUp, ListView4.MouseUp, StatusStrip1.MouseUp
        MouseReleased()
    End Sub

    ''' <summary>
    ''' One wheel notch (delta 120) steps the selection by one placement, clamped to the first and
    ''' last. It is ignored during any drag. Example: index 2 with delta −240 selects 0.
    ''' </summary>
    Private Sub MouseWheelSelect(ByVal delta As Integer)
        If (Placements.Length > 0 And addstate = 0 And movestate = 0 And dragstate = 0) Then
            Dim sl As Double = SelectedIndex + (delta / 120)
            If sl > Placements.Length - 1 Then
                sl = Placements.Length - 1
            ElseIf sl < 0 Then
                sl = 0
            End If
            ' The Double step is converted to Integer when passed to SelectObject.
            SelectObject(sl)
        End If
    End Sub
    ''' <summary>
    ''' A notch goes to the focused control and then to each of its parents up to the form, so the
    ''' form alone handles it, once.
    ''' </summary>
    Private Sub Me_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        MouseWheelSelect(e.Delta)
    End Sub

    ''' <summary>
    ''' Pans content 50 px right only while the leftmost of the frame and all placements is left of
    ''' x = 150. Example: leftmost 60 becomes 110, then 160; the third click does nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim val As Integer = PictureBox2.Location.X
        For i = 0 To Placements.Length - 1
            If Placements(i).Picture.Location.X < val Then
                val = Placements(i).Picture.Location.X
            End If
        Next
        If val < 150 Then
            PictureBox1.Location = New Point(PictureBox1.Location.X + 50, PictureBox1.Location.Y)
            PictureBox2.Location = New Point(PictureBox2.Location.X + 50, PictureBox2.Location.Y)
            For i = 0 To Placements.Length - 1
                Placements(i).Picture.Location = New Point(Placements(i).Picture.Location.X + 50, Placements(i).Picture.Location.Y)
            Next
            Overlay.Location = New Point(Overlay.Location.X + 50, Overlay.Location.Y)
        End If
    End Sub
    ''' <summary>
    ''' The extent is the farthest right edge of the frame or any placement, measured from the
    ''' frame's left. Content shifts 50 px left while that edge, PictureBox1.X + extent, is past
    ''' 900; PictureBox1 and PictureBox2 share one location. Example: frame at 50, width 1002: it
    ''' moves to −100, then −150, where the right edge is 852 and panning stops.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim val As Integer = PictureBox2.Width
        For i = 0 To Placements.Length - 1
            If (Placements(i).Picture.Location.X + Placements(i).Picture.Width) - PictureBox2.Location.X > val Then
                val = (Placements(i).Picture.Location.X + Placements(i).Picture.Width) - PictureBox2.Location.X
            End If
        Next
        If PictureBox1.Location.X > 900 - val Then
            PictureBox1.Location = New Point(PictureBox1.Location.X - 50, PictureBox1.Location.Y)
            PictureBox2.Location = New Point(PictureBox2.Location.X - 50, PictureBox2.Location.Y)
            For i = 0 To Placements.Length - 1
                Placements(i).Picture.Location = New Point(Placements(i).Picture.Location.X - 50, Placements(i).Picture.Location.Y)
            Next
            Overlay.Location = New Point(Overlay.Location.X - 50, Overlay.Location.Y)
        End If
    End Sub
    ''' <summary>
    ''' Vertical counterpart of Button1: shifts down while the topmost edge is above y = 150.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim val As Integer = PictureBox2.Location.Y
        For i = 0 To Placements.Length - 1
            If Placements(i).Picture.Location.Y < val Then
                val = Placements(i).Picture.Location.Y
            End If
        Next
        If val < 150 Then
            PictureBox1.Location = New Point(PictureBox1.Location.X, PictureBox1.Location.Y + 50)
            PictureBox2.Location = New Point(PictureBox2.Location.X, PictureBox2.Location.Y + 50)
            For i = 0 To Placements.Length - 1
                Placements(i).Picture.Location = New Point(Placements(i).Picture.Location.X, Placements(i).Picture.Location.Y + 50)
            Next
            Overlay.Location = New Point(Overlay.Location.X, Overlay.Location.Y + 50)
        End If
    End Sub
    ''' <summary>
    ''' Vertical counterpart of Button2: shifts up while the lowest edge is below y = 800.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim val As Integer = PictureBox2.Height
        For i = 0 To Placements.Length - 1
            If (Placements(i).Picture.Location.Y + Placements(i).Picture.Height) - PictureBox2.Location.Y > val Then
                val = (Placements(i).Picture.Location.Y + Placements(i).Picture.Height) - PictureBox2.Location.Y
            End If
        Next
        If PictureBox1.Location.Y > 800 - val Then
            PictureBox1.Location = New Point(PictureBox1.Location.X, PictureBox1.Location.Y - 50)
            PictureBox2.Location = New Point(PictureBox2.Location.X, PictureBox2.Location.Y - 50)
            For i = 0 To Placements.Length - 1
                Placements(i).Picture.Location = New Point(Placements(i).Picture.Location.X, Placements(i).Picture.Location.Y - 50)
            Next
            Overlay.Location = New Point(Overlay.Location.X, Overlay.Location.Y - 50)
        End If
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' Pointer position is reported relative to the frame, with the same menu-height offset
        ' used for placements.
        ToolStripStatusLabel1.Text = "Mouse Position: " & (Me.PointToClient(MousePosition).X - PictureBox2.Location.X).ToString & ", " & ((Me.PointToClient(MousePosition).Y - MenuStrip1.Height - ToolStrip1.Height) - PictureBox2.Location.Y).ToString

        MouseOverDragBar = 0
        If dragstate = 0 And movestate = 0 And addstate = 0 Then
            ' A vertical bar matches when the pointer is within the overlay's vertical span and
            ' within 1 px of the bar's X. Horizontal bars are tested afterwards, so they win where
            ' both match; among bars, the last match wins.
            If Me.PointToClient(MousePosition).Y - MenuStrip1.Height - ToolStrip1.Height >= Overlay.Location.Y And Me.PointToClient(MousePosition).Y - MenuStrip1.Height - ToolStrip1.Height <= Overlay.Location.Y + Overlay.Height - 1 Then
                For i = 0 To DragXSize.Length - 1
                    If Me.PointToClient(MousePosition).X >= Overlay.Location.X + DragXSize(i) - 1 And Me.PointToClient(MousePosition).X <= Overlay.Location.X + DragXSize(i) + 1 Then
                        MouseOverDragBar = 1
                        DragBarNum = i
                    End If
                Next
            End If
            If Me.PointToClient(MousePosition).X >= Overlay.Location.X And Me.PointToClient(MousePosition).X <= Overlay.Location.X + Overlay.Width - 1 Then
                For i = 0 To DragYSize.Length - 1
                    If Me.PointToClient(MousePosition).Y - MenuStrip1.Height - ToolStrip1.Height >= Overlay.Location.Y + DragYSize(i) - 1 And Me.PointToClient(MousePosition).Y - MenuStrip1.Height - ToolStrip1.Height <= Overlay.Location.Y + DragYSize(i) + 1 Then
                        MouseOverDragBar = 2
                        DragBarNum = i
                    End If
                Next
            End If
            ' The bars lie inside the overlay, so its own cursor marks them. Mono keeps Cursor.Current,
            ' which Overlay_MouseDown and MouseMove set, until it is set again: off every bar both
            ' are given back, once.
            If MouseOverDragBar = 1 Then
                Overlay.Cursor = Cursors.VSplit
            ElseIf MouseOverDragBar = 2 Then
                Overlay.Cursor = Cursors.HSplit
            ElseIf Overlay.Cursor IsNot Cursors.Default Then
                Overlay.Cursor = Cursors.Default
                Cursor.Current = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Text that CInt rejects is ignored and the frame keeps its width. Otherwise the width is
    ''' clamped to 480–15000, and 2 px is added for the frame border, which SaveFile subtracts.
    ''' Examples: "1000" gives 1002, "300" gives 482, "20000" gives 15002.
    ''' </summary>
    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        Try
            Dim tempint As Integer = CInt(TextBox2.Text)
        Catch ex As Exception
            Exit Sub
        End Try
        If TextBox2.Text <= 15000 Then
            If TextBox2.Text >= 480 Then
                PictureBox2.Width = TextBox2.Text + 2
            Else
                PictureBox2.Width = 482
            End If
        Else
            PictureBox2.Width = 15002
        End If
    End Sub
    ''' <summary>
    ''' Same as the width box, with a 272–15000 range.
    ''' </summary>
    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        Try
            Dim tempint As Integer = CInt(TextBox3.Text)
        Catch ex As Exception
            Exit Sub
        End Try
        If TextBox3.Text <= 15000 Then
            If TextBox3.Text >= 272 Then
                PictureBox2.Height = TextBox3.Text + 2
            Else
                PictureBox2.Height = 274
            End If
        Else
            PictureBox2.Height = 15002
        End If
    End Sub
    ''' <summary>
    ''' Acts on the menu item's text, which must match the strings SelectObject adds.
    ''' </summary>
    Private Sub TheMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles TheMenu.ItemClicked
        If e.ClickedItem.Text = "Change Direction" Then
            If RaymanDirection = 0 Then
                RaymanDirection = 1
            Else
                RaymanDirection = 0
            End If
            UpdateAfterDrag()
        ElseIf e.ClickedItem.Text = "Increase Bumps" Then
            Array.Resize(Placements(SelectedIndex).SizeY, Placements(SelectedIndex).SizeY.Length + 1)
            ' A new Recorder section starts with one segment.
            Placements(SelectedIndex).SizeY(Placements(SelectedIndex).SizeY.Length - 1) = 1
            UpdateAfterDrag()
        ElseIf e.ClickedItem.Text = "Decrease Bumps" Then
            Array.Resize(Placements(SelectedIndex).SizeY, Placements(SelectedIndex).SizeY.Length - 1)
            UpdateAfterDrag()
        ElseIf e.ClickedItem.Text = "Add Ridge" Then
            Placements(SelectedIndex).HasRidge = 1
            UpdateAfterDrag()
        ElseIf e.ClickedItem.Text = "Remove Ridge" Then
            Placements(SelectedIndex).HasRidge = 0
            UpdateAfterDrag()
        ElseIf e.ClickedItem.Text = "Add Flute Tree" Then
            ' The land's position is saved first because NewPlacement makes the new tree the
            ' selection.
            Dim ocx As Integer = Placements(SelectedIndex).Picture.Location.X
            Dim ocy As Integer = Placements(SelectedIndex).Picture.Location.Y
            Dim ni As Integer = NextFreeSpace(SelectedIndex)
            If ni <> -1 Then
                NewPlacement(False, "Flute Tree 1", , {0}, , , SelectedIndex, ni)
                ' The tree sits at land X + 85 + slot × column width and 157 px above the land's
                ' top. OpenFile relinks trees using the same two offsets, and DuplicateObject uses
                ' the same X, so all three must change together.
                Placements(SelectedIndex).Picture.Location = New Point(ocx + 85 + (ni * MusicLand1(3).Width), ocy - 157)
                Overlay.Location = Placements(SelectedIndex).Picture.Location
                UpdatePropertiesLabel(SelectedIndex)
            End If
        End If
    End Sub
    Private Sub ChangeEnding_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ChangeEnding.DropDownItemClicked
        ' Item text "Type n" maps to EndType n − 1 through Substring(5) and numeric conversion;
        ' choosing the current ending does nothing.
        If Placements(SelectedIndex).EndType + 1 = e.ClickedItem.Text.Substring(5, e.ClickedItem.Text.Length - 5) Then
            Exit Sub
        End If

        For i = 0 To EndTypeItems.Length - 1
            EndTypeItems(i).Checked = False
        Next
        EndTypeItems(Placements(SelectedIndex).EndType).Checked = True
        Placements(SelectedIndex).EndType = e.ClickedItem.Text.Substring(5, e.ClickedItem.Text.Length - 5) - 1

        UpdateAfterDrag()
    End Sub
    ''' <summary>
    ''' Finds the lowest column slot on land index where a three-column tree fits without
    ''' overlapping existing trees. It returns that slot, or −1 when the slot is not below SizeX −
    ''' 2. An index of 0 or less leaves at once, returning the Integer default 0.
    ''' </summary>
    Private Function NextFreeSpace(ByVal index As Integer) As Integer
        If index <= 0 Then
            Exit Function
        End If
        Dim oldval As Integer = 0
        Dim locinds() As Integer = {}
        For i = 0 To Placements.Length - 1
            If Placements(i).LockedIndex = index Then
                Array.Resize(locinds, locinds.Length + 1)
                locinds(locinds.Length - 1) = Placements(i).LockedDisplacement
            End If
        Next
        Dim EarlierPossibles As Integer = oldval
        ' Each pass pushes the candidate past any tree starting within it or the next two columns,
        ' and passes repeat until one changes nothing. Example: trees at 0 and 4 move the
        ' candidate to 3 and then 7 in one pass. SizeX 10 returns 7; SizeX 9 returns −1.
        Do
            EarlierPossibles = oldval
            For i = 0 To locinds.Length - 1
                If locinds(i) >= oldval And locinds(i) <= oldval + 2 Then
                    oldval = locinds(i) + 3
                End If
            Next
            If oldval = EarlierPossibles Then
                Exit Do
            End If
        Loop
        If oldval < Placements(index).SizeX - 2 Then
            Return oldval
        End If
        Return -1
    End Function

    Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Deleting makes a held Delete key act once until KeyUp clears it.
        If (e.KeyCode = Keys.Delete And Deleting = 0) Then
            DeleteObject(SelectedIndex)
            Deleting = 1
        End If
    End Sub
    Private Sub Me_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Deleting = 0
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds Placements without the target and without the trees locked to it, removing their
    ''' pictures from Panel1. PlaceMark records each kept entry's old index, so LockedIndex values
    ''' are remapped to new positions. Example: deleting 1 from five entries gives PlaceMark
    ''' {0,2,3,4}, and a tree locked to 3 becomes locked to 2.
    ''' </summary>
    Private Sub DeleteObject(index As Integer)
        If SelectedIndex > 0 Then
            Dim Places() As Placement = {}
            Dim PlaceMark() As Integer = {}
            For i = 0 To Placements.Length - 1
                If (i <> index And Placements(i).LockedIndex <> index) Then
                    Array.Resize(Places, Places.Length + 1)
                    Places(Places.Length - 1) = Placements(i)
                    Array.Resize(PlaceMark, PlaceMark.Length + 1)
                    PlaceMark(PlaceMark.Length - 1) = i
                Else
                    Panel1.Controls.Remove(Placements(i).Picture)
                End If
            Next
            Placements = Places
            For i = 0 To Placements.Length - 1
                For j = 0 To PlaceMark.Length - 1
                    If Placements(i).LockedIndex = PlaceMark(j) Then
                        Placements(i).LockedIndex = j
                    End If
                Next
            Next
            ' After a delete, the selection moves to the last remaining placement.
            SelectObject(Placements.Length - 1)
        End If
    End Sub
    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteObject(SelectedIndex)
    End Sub

    Private Sub DuplicateObject(index As Integer, Optional lockedind As Integer = -1)
        ' Copies an unlocked placement, or a tree whose land is being copied (lockedind is then
        ' the new land). SizeY is cloned so the copy does not share the original's array. The copy
        ' is offset 50,50; the land and its trees get the same offset, so the copied slot stays
        ' valid.
        If index > 0 And (Placements(index).LockedIndex = -1 Or lockedind <> -1) Then
            NewPlacement(False, Placements(index).Name, Placements(index).SizeX, Placements(index).SizeY.Clone, Placements(index).HasRidge, Placements(index).EndType, lockedind, Placements(index).LockedDisplacement)
            Placements(SelectedIndex).Picture.Location = New Point(Placements(index).Picture.Location.X + 50, Placements(index).Picture.Location.Y + 50)
            Overlay.Location = Placements(SelectedIndex).Picture.Location
            UpdatePropertiesLabel(SelectedIndex)
        ElseIf index > 0 And Placements(index).LockedIndex <> -1 And lockedind = -1 Then
            If Placements(index).Name = "Flute Tree 1" Then
                Dim ocx As Integer = Placements(Placements(index).LockedIndex).Picture.Location.X
                Dim ocy As Integer = Placements(Placements(index).LockedIndex).Picture.Location.Y
                Dim ni As Integer = NextFreeSpace(Placements(index).LockedIndex)
                If ni <> -1 Then
                    NewPlacement(False, "Flute Tree 1", , Placements(index).SizeY.Clone, 1, 1, Placements(index).LockedIndex, ni)
                    Placements(SelectedIndex).Picture.Location = New Point(ocx + 85 + (ni * MusicLand1(3).Width), Placements(index).Picture.Location.Y)
                    Overlay.Location = Placements(SelectedIndex).Picture.Location
                    UpdatePropertiesLabel(SelectedIndex)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Duplicates the selection, then copies onto the new land each tree locked to the original.
    ''' The loop bound is fixed when the loop starts, and the copies are locked to newindex, so they
    ''' are not matched again.
    ''' </summary>
    Private Sub DuplicateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DuplicateToolStripMenuItem.Click
        Dim oldindex As Integer = SelectedIndex
        DuplicateObject(SelectedIndex, -1)
        Dim newindex As Integer = SelectedIndex
        For i = 0 To Placements.Length - 1
            If Placements(i).LockedIndex = oldindex Then
                DuplicateObject(i, newindex)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes header lines (name, author, size, background), the start location and direction, then
    ''' one line per placement. Each line is the name without spaces plus x, y relative to the frame
    ''' and kind-specific numbers. Tree lines carry no land link; OpenFile rebuilds it from
    ''' positions.
    ''' </summary>
    Private Sub SaveFile(ByVal path As String)
        Dim LevelName As String = "Untitled"
        ' Blank or space-only text falls back to "Untitled" / "Anonymous".
        If TextBox1.Text.Replace(" ", "") <> "" Then
            LevelName = TextBox1.Text
        End If
        Dim Author As String = "Anonymous"
        If TextBox4.Text.Replace(" ", "") <> "" Then
            Author = TextBox4.Text
        End If
        ' Width and height drop the 2 px border that the TextBox handlers add.
        Dim SaveString As String = "Name: " & LevelName & vbNewLine & "Author: " & Author & vbNewLine & vbNewLine & "Width: " & (PictureBox2.Width - 2).ToString & vbNewLine & "Height: " & (PictureBox2.Height - 2).ToString & vbNewLine & "Background: "
        ' Used only when no background item is checked.
        Dim Background As String = "Music3"
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Checked = True Then
                Background = ListView1.Items(i).Text.Replace(" ", "")
            End If
        Next
        SaveString &= Background & vbNewLine & vbNewLine & "Start Location: " & (Placements(0).Picture.Location.X - PictureBox2.Location.X).ToString & ", " & (Placements(0).Picture.Location.Y - PictureBox2.Location.Y).ToString & vbNewLine & "Direction: "
        If RaymanDirection = 0 Then
            SaveString &= "Left"
        Else
            SaveString &= "Right"
        End If
        SaveString &= vbNewLine & vbNewLine
        ' Starts at 1 because placement 0 is written as Start Location and Direction.
        For i = 1 To Placements.Length - 1
            SaveString &= Placements(i).Name.Replace(" ", "") & ": " & (Placements(i).Picture.Location.X - PictureBox2.Location.X).ToString & ", " & (Placements(i).Picture.Location.Y - PictureBox2.Location.Y).ToString
            If Placements(i).Name = "Music Land 1" Then
                SaveString &= ", " & Placements(i).SizeX.ToString & ", " & Placements(i).SizeY(0).ToString
            ElseIf Placements(i).Name = "Recorder 1" Then
                SaveString &= ", "
                If Placements(i).HasRidge = 1 Then
                    SaveString &= "1, "
                Else
                    SaveString &= "0, "
                End If
                ' Recorder fields are ridge, ending, number of sections minus one, then every
                ' section count. Example: {1,2} with ridge and type 1 appends ", 1, 1, 1, 1, 2".
                SaveString &= Placements(i).EndType.ToString & ", " & (Placements(i).SizeY.Length - 1).ToString
                For z = 0 To Placements(i).SizeY.Length - 1
                    SaveString &= ", " & Placements(i).SizeY(z).ToString
                Next
            ElseIf Placements(i).Name = "Flute Tree 1" Then
                SaveString &= ", " & Placements(i).SizeY(0).ToString
            End If
            SaveString &= vbNewLine
        Next
        File.WriteAllText(path, SaveString)
    End Sub
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        ' Asks only when no path is known; later saves overwrite the same file. Save As always
        ' asks.
        If SavePath = "" Then
            Dim MySaveFile As New SaveFileDialog
            MySaveFile.Filter = "Rayman Map File (*map)|*.map"
            If MySaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                SavePath = MySaveFile.FileName
            End If
        End If
        If SavePath <> "" Then
            SaveFile(SavePath)
        End If
    End Sub
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        If SavePath = "" Then
            Dim MySaveFile As New SaveFileDialog
            MySaveFile.Filter = "Rayman Map File (*map)|*.map"
            If MySaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                SavePath = MySaveFile.FileName
            End If
        End If
        If SavePath <> "" Then
            SaveFile(SavePath)
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsToolStripMenuItem.Click
        Dim MySaveFile As New SaveFileDialog
        MySaveFile.Filter = "Rayman Map File (*map)|*.map"
        If MySaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            SavePath = MySaveFile.FileName
            SaveFile(SavePath)
        End If
    End Sub
    ''' <summary>
    ''' Resets the editor to just the start placement, then reads the file line by line by prefix.
    ''' Unknown lines are skipped, and fields missing from the file keep the defaults set below.
    ''' Trees are linked to their land only after every line is read.
    ''' </summary>
    Private Sub OpenFile(ByVal path As String)
        Dim OpenedString As String = File.ReadAllText(path)
        Dim lines() As String = SplitToLines(OpenedString)
        Dim strs() As String
        For i = 1 To Placements.Length - 1
            Panel1.Controls.Remove(Placements(i).Picture)
        Next
        Array.Resize(Placements, 1)
        SelectObject(0)
        ' Frame and PictureBox1 both return to 50,50; file coordinates are relative to the frame
        ' and are applied from PictureBox1, which is at the same spot.
        PictureBox1.Location = New Point(50, 50)
        PictureBox2.Location = New Point(50, 50)
        Placements(0).Picture.Location = New Point(PictureBox1.Location.X + 50, PictureBox1.Location.Y + 50)
        Overlay.Location = Placements(0).Picture.Location
        UpdatePropertiesLabel(SelectedIndex)
        ' Setting these boxes runs their TextChanged handlers, which resize the frame.
        TextBox2.Text = "1000"
        TextBox3.Text = "1000"
        TextBox1.Text = "Untitled"
        TextBox4.Text = "Anonymous"
        For i = 0 To lines.Length - 1
            If lines(i).StartsWith("Name:") Then
                ' A value is used only if it contains something besides spaces and tabs.
                If lines(i).Substring(5, lines(i).Length - 5).Replace(" ", "").Replace(Chr(9), "") <> "" Then
                    TextBox1.Text = lines(i).Substring(5, lines(i).Length - 5).Trim(" ")
                End If
            ElseIf lines(i).StartsWith("Author:") Then
                If lines(i).Substring(7, lines(i).Length - 7).Replace(" ", "").Replace(Chr(9), "") <> "" Then
                    TextBox4.Text = lines(i).Substring(7, lines(i).Length - 7).Trim(" ")
                End If
            ElseIf lines(i).StartsWith("Width:") Then
                If lines(i).Substring(6, lines(i).Length - 6).Replace(" ", "").Replace(Chr(9), "") <> "" Then
                    TextBox2.Text = lines(i).Substring(6, lines(i).Length - 6).Trim(" ")
                End If
            ElseIf lines(i).StartsWith("Height:") Then
                If lines(i).Substring(7, lines(i).Length - 7).Replace(" ", "").Replace(Chr(9), "") <> "" Then
                    TextBox3.Text = lines(i).Substring(7, lines(i).Length - 7).Trim(" ")
                End If
            ElseIf lines(i).StartsWith("Background:") Then
                ' Compared with the display text without spaces, the form SaveFile writes;
                ' checking the item runs the radio handler. With no match, the previous choice
                ' stays.
                Dim bg As String = lines(i).Substring(11, lines(i).Length - 11).Trim(" ")
                For y = 0 To ListView1.Items.Count - 1
                    If ListView1.Items(y).Text.Replace(" ", "") = bg Then
                        ListView1.Items(y).Checked = True
                    End If
                Next
            ElseIf lines(i).StartsWith("Start Location:") Then
                ' Spaces are removed and the text is split at the first comma. Bad numbers show a
                ' message and use 50,50.
                Dim tempstr As String = lines(i).Substring(15, lines(i).Length - 15).Replace(" ", "")
                Dim spx As Integer = 50
                Dim spy As Integer = 50
                Try
                    spx = CInt(tempstr.Substring(0, tempstr.IndexOf(",")))
                    spy = CInt(tempstr.Substring(tempstr.IndexOf(",") + 1, tempstr.Length - tempstr.IndexOf(",") - 1))
                Catch ex As Exception
                    MessageBox.Show("Rayman Start Location: Unable to load. Please check that the values are numeric. Default start position used", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    spx = 50
                    spy = 50
                End Try
                Placements(0).Picture.Location = New Point(PictureBox1.Location.X + spx, PictureBox1.Location.Y + spy)
                Overlay.Location = Placements(0).Picture.Location
                UpdatePropertiesLabel(SelectedIndex)
            ElseIf lines(i).StartsWith("Direction:") Then
                If lines(i).Substring(10, lines(i).Length - 10).Trim(" ") = "Left" Then
                    RaymanDirection = 0
                Else
                    RaymanDirection = 1
                End If
                ' Redraws SelectedIndex. SaveFile writes Direction before any placement line, so
                ' for such files the selection is still the start placement here.
                UpdateAfterDrag()
            ElseIf lines(i).StartsWith("MusicLand1:") Then
                ' Fields after the prefix, spaces removed, are x, y, columns and rows. A missing
                ' field throws and shows the same message.
                strs = SplitString(lines(i).Substring(11, lines(i).Length - 11).Replace(" ", ""), ",")
                Try
                    Dim _Displacementx As Integer = CInt(strs(0))
                    Dim _Displacementy As Integer = CInt(strs(1))
                    Dim _Sizex As Integer = CInt(strs(2))
                    Dim _Sizey As Integer = CInt(strs(3))
                    NewPlacement(False, "Music Land 1", _Sizex, {_Sizey}, 1, 1)
                    Placements(Placements.Length - 1).Picture.Location = New Point(PictureBox1.Location.X + _Displacementx, PictureBox1.Location.Y + _Displacementy)
                    Overlay.Location = Placements(Placements.Length - 1).Picture.Location
                    UpdatePropertiesLabel(SelectedIndex)
                Catch ex As Exception
                    MessageBox.Show("Music Land 1: Unable to load. Please check that the values are numeric.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            ElseIf lines(i).StartsWith("Recorder1:") Then
                strs = SplitString(lines(i).Substring(10, lines(i).Length - 10).Replace(" ", ""), ",")
                Try
                    Dim _Displacementx As Integer = CInt(strs(0))
                    Dim _Displacementy As Integer = CInt(strs(1))
                    Dim _HasRidge As Integer = CInt(strs(2))
                    Dim _EndType As Integer = CInt(strs(3))
                    Dim _Bumpsy As Integer = CInt(strs(4))
                    Dim BumpsArr() As Integer = {}
                    ' The count field n is followed by n + 1 section values, read from field 5
                    ' onward.
                    For y = 0 To _Bumpsy
                        Array.Resize(BumpsArr, BumpsArr.Length + 1)
                        BumpsArr(BumpsArr.Length - 1) = CInt(strs(5 + y))
                    Next
                    NewPlacement(False, "Recorder 1", , BumpsArr, _HasRidge, _EndType)
                    Placements(Placements.Length - 1).Picture.Location = New Point(PictureBox1.Location.X + _Displacementx, PictureBox1.Location.Y + _Displacementy)
                    Overlay.Location = Placements(Placements.Length - 1).Picture.Location
                    UpdatePropertiesLabel(SelectedIndex)
                Catch ex As Exception
                    MessageBox.Show("Recorder 1: Unable to load. Please check that the values are numeric.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            ElseIf lines(i).StartsWith("FluteTree1:") Then
                strs = SplitString(lines(i).Substring(11, lines(i).Length - 11).Replace(" ", ""), ",")
                Try
                    Dim _Displacementx As Integer = CInt(strs(0))
                    Dim _Displacementy As Integer = CInt(strs(1))
                    Dim _Sizey As Integer = CInt(strs(2))
                    ' Loaded unlocked; the land may come later in the file, so linking waits until
                    ' after the loop.
                    NewPlacement(False, "Flute Tree 1", , {_Sizey}, 1, 1)
                    Placements(Placements.Length - 1).Picture.Location = New Point(PictureBox1.Location.X + _Displacementx, PictureBox1.Location.Y + _Displacementy)
                    Overlay.Location = Placements(Placements.Length - 1).Picture.Location
                    UpdatePropertiesLabel(SelectedIndex)
                Catch ex As Exception
                    MessageBox.Show("Flute Tree 1: Unable to load. Please check that the values are numeric.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            ElseIf lines(i).StartsWith("TrebleClef:") Then
                strs = SplitString(lines(i).Substring(11, lines(i).Length - 11).Replace(" ", ""), ",")
                Try
                    Dim _Displacementx As Integer = CInt(strs(0))
                    Dim _Displacementy As Integer = CInt(strs(1))
                    NewPlacement(False, "Treble Clef", , , , , , )
                    Placements(Placements.Length - 1).Picture.Location = New Point(PictureBox1.Location.X + _Displacementx, PictureBox1.Location.Y + _Displacementy)
                    Overlay.Location = Placements(Placements.Length - 1).Picture.Location
                    UpdatePropertiesLabel(SelectedIndex)
                Catch ex As Exception
                    MessageBox.Show("Treble Clef: Unable to load. Please check that the values are numeric.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If
        Next
        ' For each tree, looks for a Music Land whose top is 157 + k × the tree's middle-piece
        ' height below the tree's top. On that land it then looks for an X offset of 85 + m ×
        ' column width, and m becomes the slot. Example with a 40 px column: land at (300, 500)
        ' and tree at (465, 343) give slot (465 − 300 − 85) / 40 = 2.
        Dim z As Integer = 0
        Do While z < Placements.Length
            If Placements(z).Name = "Flute Tree 1" Then
                Dim foundindex As Integer = -1
                Dim foundlockdisp As Integer = -1
                For y = 0 To Placements.Length - 1
                    If y <> z Then
                        Dim val As Integer = 157
                        Do While Placements(y).Picture.Location.Y - val >= Placements(z).Picture.Location.Y
                            If Placements(y).Name = "Music Land 1" And Placements(y).Picture.Location.Y - val = Placements(z).Picture.Location.Y Then
                                Dim v As Integer = 85
                                Do While v < Placements(y).Picture.Width
                                    If Placements(y).Picture.Location.X + v = Placements(z).Picture.Location.X Then
                                        foundindex = y
                                        foundlockdisp = (v - 85) / MusicLand1(3).Width
                                        Exit Do
                                    End If
                                    v += MusicLand1(3).Width
                                Loop
                                ' Only the first matching height is tried on each candidate land
                                ' before moving to the next one.
                                Exit Do
                            End If
                            val += FluteTree1(1).Height
                        Loop
                        If foundindex <> -1 And foundlockdisp <> -1 Then
                            Placements(z).LockedIndex = foundindex
                            Placements(z).LockedDisplacement = foundlockdisp
                            Exit For
                        End If
                    End If
                Next
                If foundindex = -1 Or foundlockdisp = -1 Then
                    MessageBox.Show("Flute Tree 1: Unable to load. Could not determine the land that it is connected to.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    DeleteObject(z)
                    ' The tree is removed, and z steps back so the placement moved into slot z is
                    ' still checked.
                    z -= 1
                End If
            End If
            z += 1
        Loop
        ' Later Saves overwrite the opened file.
        SavePath = path
    End Sub
    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        Dim MyOpenFile As New OpenFileDialog
        MyOpenFile.Filter = "Rayman Map File (*map)|*.map"
        If MyOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            OpenFile(MyOpenFile.FileName)
        End If
    End Sub
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Dim MyOpenFile As New OpenFileDialog
        MyOpenFile.Filter = "Rayman Map File (*map)|*.map"
        If MyOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            OpenFile(MyOpenFile.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Same reset as OpenFile, plus the right-facing direction, the default background and an empty
    ''' SavePath, so the next Save asks for a path.
    ''' </summary>
    Private Sub NewFile()
        For i = 1 To Placements.Length - 1
            Panel1.Controls.Remove(Placements(i).Picture)
        Next
        Array.Resize(Placements, 1)
        SelectObject(0)
        PictureBox1.Location = New Point(50, 50)
        PictureBox2.Location = New Point(50, 50)
        Placements(0).Picture.Location = New Point(PictureBox1.Location.X + 50, PictureBox1.Location.Y + 50)
        Overlay.Location = Placements(0).Picture.Location
        RaymanDirection = 1
        ' SelectObject(0) runs first, so this redraws the start placement with the new direction.
        UpdateAfterDrag()
        UpdatePropertiesLabel(SelectedIndex)
        TextBox2.Text = "1000"
        TextBox3.Text = "1000"
        TextBox1.Text = "Untitled"
        TextBox4.Text = "Anonymous"
        ListView1.Items(6).Checked = True
        SavePath = ""
    End Sub
    Private Sub NewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewToolStripMenuItem.Click
        NewFile()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        NewFile()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click
        MsgBox("Sorry, I haven't had time to do this yet :P")
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContentsToolStripMenuItem.Click
        MsgBox("Sorry, I haven't had time to do this yet :P")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        MessageBox.Show("Rayman PSP Level Editor" & vbNewLine & "Created By: Fennetor" & vbNewLine & "Designed for use with Rayman PSP game.", "Rayman PSP Level Editor", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Splits on CRLF, CR or LF alone, then strips any CR or LF left in each piece, so each gives
    ''' clean lines.
    ''' </summary>
    Public Function SplitToLines(ByVal text As String) As String()
        ' Text ending in a line break yields an empty last line, which OpenFile skips because it
        ' matches no prefix.
        Dim lines() As String = text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(vbCr)
        For i As Integer = 0 To lines.Length - 1
            lines(i) = lines(i).Replace(vbCr, "").Replace(vbLf, "")
        Next
        Return lines
    End Function

    ''' <summary>
    ''' Splits on a separator of any length and keeps empty pieces. Examples: "1,2,,3" gives
    ''' {"1","2","","3"}, "5," gives {"5",""}, and text without the separator gives one element.
    ''' </summary>
    Public Function SplitString(ByVal stringtosplit As String, ByVal separator As String) As String()
        If separator.Length = 0 Then
            Dim lines() As String = stringtosplit.Split(separator)
            Return lines
        End If
        Dim FinalArray() As String = {}
        Dim index As Integer
        Do
            index = stringtosplit.IndexOf(separator)
            If index = -1 Then
                Array.Resize(FinalArray, FinalArray.Length + 1)
                FinalArray(FinalArray.Length - 1) = stringtosplit
                Return FinalArray
            Else
                Array.Resize(FinalArray, FinalArray.Length + 1)
                FinalArray(FinalArray.Length - 1) = stringtosplit.Substring(0, index)
                stringtosplit = stringtosplit.Substring(index + separator.Length, stringtosplit.Length - index - separator.Length)
            End If
        Loop
    End Function
End Class
