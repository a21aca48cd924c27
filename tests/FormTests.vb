Imports System.IO
Imports System.Reflection
Imports Xunit
Imports Rayman_PSP_Level_Editor

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test shows a real Form1, so Form1_Load runs, and drives it through the form's own
''' handlers, reached by reflection, with the pointer placed by Cursor.Position.
''' </summary>
Public Class FormTests
    Implements IDisposable
    ''' <summary>
    ''' Covers both private and public instance members, so the handlers, fields and properties of
    ''' Form1 can be reached whichever way they are declared.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test gets its own shown
    ''' Form1, which Dispose closes.
    ''' </summary>
    Private ReadOnly F As New Form1
    ''' <summary>
    ''' One shared folder under the system temp path; NewPath deletes single files in it, and the
    ''' folder itself is kept between tests.
    ''' </summary>
    Private ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), "mapeditor-tests")

    Shared Sub New()
        ' The runner's exit watchdog is the first to use a delay, while Mono is already shutting
        ' down; a class set up midway then aborts the run. One delay now sets those classes up.
        Threading.Tasks.Task.Delay(1).Wait()
    End Sub

    Public Sub New()
        Directory.CreateDirectory(Temp)
        ' A fixed form position makes PointToScreen in PointAt map Panel1 coordinates to the same
        ' screen points in every test.
        F.StartPosition = FormStartPosition.Manual
        F.Location = Point.Empty
        F.Show()
        ' Pumps the messages queued by Show before the first step of the test acts on the form.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Timer1 is not among the form's components, so it would go on ticking after Dispose.
        GetV("Timer1").Stop()
        F.Dispose()
    End Sub

    ''' <summary>
    ''' Looks for a field first and then a property, because the form keeps some state in each.
    ''' Calls such as GetV(...).Text on the returned Object are late bound. A name that is neither
    ''' makes GetProperty return Nothing, and the call then fails.
    ''' </summary>
    Private Function GetV(name As String) As Object
        Dim fi As FieldInfo = GetType(Form1).GetField(name, Flags)
        If fi IsNot Nothing Then Return fi.GetValue(F)
        Return GetType(Form1).GetProperty(name, Flags).GetValue(F)
    End Function
    Private Function Run(name As String, ParamArray args() As Object) As Object
        ' The handler is found by name alone, and args must match its parameters in order and
        ' count.
        Return GetType(Form1).GetMethod(name, Flags).Invoke(F, args)
    End Function
    Private Function Placements() As Array
        Return GetV("Placements")
    End Function
    Private Function Names() As String()
        Return Placements().Cast(Of Object).Select(Function(o) CStr(o.Name)).ToArray()
    End Function
    Private Function Texts(list As String, Optional checkedOnly As Boolean = False) As String()
        ' With checkedOnly False, "i.Checked Or Not checkedOnly" is true for every item, so every
        ' text is returned.
        Return CType(GetV(list), ListView).Items.Cast(Of ListViewItem).Where(Function(i) i.Checked Or Not checkedOnly).Select(Function(i) i.Text).ToArray()
    End Function
    Private Function P(i As Integer) As Object
        Return Placements().GetValue(i)
    End Function
    ''' <summary>Where placement i stands in the level, as SaveFile writes it.</summary>
    Private Function LevelPos(i As Integer) As Point
        ' Picture is read late bound from the placement element.
        Dim picture As PictureBox = P(i).Picture
        Dim frame As PictureBox = GetV("PictureBox2")
        ' Positions on the level are counted from the frame's corner: a picture at 230, 240 in a
        ' frame at 180, 190 gives 50, 50.
        Return picture.Location - New Size(frame.Location)
    End Function

    ''' <summary>Puts the pointer at x, y of Panel1, the coordinates the form's code works in.</summary>
    Private Sub PointAt(x As Integer, y As Integer)
        ' PointToScreen takes form client coordinates, and Panel1 starts below both strips, so
        ' their heights are added to y. With strips 24 and 25 px high, y 100 becomes client y 149.
        Cursor.Position = F.PointToScreen(New Point(x, y + GetV("MenuStrip1").Height + GetV("ToolStrip1").Height))
        ' Lets the form see the moved pointer before the next handler reads it.
        Application.DoEvents()
    End Sub
    Private Sub Release(control As String)
        ' OnMouseUp is protected, so it is called through reflection. It raises the control's
        ' MouseUp event, which ends a drag that began from that control.
        GetType(Control).GetMethod("OnMouseUp", Flags).Invoke(GetV(control), {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub
    Private Sub MouseDownAt(x As Integer, y As Integer)
        PointAt(x, y)
        ' Timer2_Tick runs first so the form has taken in the pointer at its new place, drag-bar
        ' cursor included, before the press.
        Run("Timer2_Tick", Nothing, EventArgs.Empty)
        Run("Overlay_MouseDown", GetV("Overlay"), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub
    ''' <summary>Grabs the selected object at dx, dy of its overlay, moves the pointer by mx, my and lets Timer1 tick.</summary>
    Private Sub DragSelected(dx As Integer, dy As Integer, mx As Integer, my As Integer)
        ' The overlay's location is in Panel1 coordinates, the same ones PointAt takes.
        Dim o As Point = GetV("Overlay").Location
        MouseDownAt(o.X + dx, o.Y + dy)
        PointAt(o.X + dx + mx, o.Y + dy + my)
        ' Only one tick runs, so the whole move by mx, my is applied in a single step.
        Run("Timer1_Tick")
        Release("Overlay")
    End Sub

    ''' <summary>Drags an item of ListView3 or ListView4 to x, y of Panel1 and releases it there.</summary>
    Private Sub Drop(list As String, item As Integer, x As Integer, y As Integer)
        PointAt(x, y)
        ' The ItemDrag handler adds a new placement at the pointer, and Release ends the drag so
        ' later ticks no longer move it.
        Run(list & "_ItemDrag", GetV(list), New ItemDragEventArgs(MouseButtons.Left, GetV(list).Items(item)))
        Release(list)
    End Sub
    Private Sub Click(handler As String)
        Run(handler, Nothing, EventArgs.Empty)
    End Sub
    Private Sub Menu(text As String)
        ' First throws when no item has that text, so a menu entry the form does not offer fails
        ' the test.
        Dim item As ToolStripItem = MenuItems().First(Function(i) i.Text = text)
        Run("TheMenu_ItemClicked", GetV("TheMenu"), New ToolStripItemClickedEventArgs(item))
    End Sub
    Private Function MenuTexts() As String()
        Return MenuItems().Select(Function(i) i.Text).ToArray()
    End Function
    Private Function MenuItems() As IEnumerable(Of ToolStripItem)
        Return CType(GetV("TheMenu"), ContextMenuStrip).Items.Cast(Of ToolStripItem)
    End Function

    ''' <summary>
    ''' Runs a handler that may show modal boxes. A message box is closed and its caption and text
    ''' kept; a file dialog gets filePath typed as its file name and its Save or Open button pressed.
    ''' </summary>
    Private Function Modal(action As Action, Optional filePath As String = Nothing) As List(Of String)
        ' Holds one entry per box closed: "caption: text" for a message box, and only the caption
        ' for a file dialog.
        Dim said As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread while a modal box runs its own message
        ' loop, so it can answer the box from inside that loop.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' The forms are copied to an array first because closing one
                               ' changes Application.OpenForms during the loop.
                               For Each o As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If o Is F Then Continue For
                                   ' A form with a msgbox_text field is taken to be a message box.
                                   ' Any other form besides F is handled as a file dialog.
                                   Dim text As FieldInfo = o.GetType().GetField("msgbox_text", Flags)
                                   If text IsNot Nothing Then
                                       said.Add(o.Text & ": " & text.GetValue(o))
                                       o.Close()
                                   Else
                                       said.Add(o.Text)
                                       ' The editable drop-down box is the dialog's file name box.
                                       o.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = filePath
                                       o.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" Or b.Text = "Open").PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            ' Disposing the timer stops it even when the action throws, so it cannot answer boxes
            ' from a later test.
            t.Dispose()
        End Try
        ' Empty when the action showed no box at all.
        Return said
    End Function
    Private Function NewPath(name As String) As String
        Dim mapPath As String = Path.Combine(Temp, name)
        ' File.Delete does nothing for a missing file. Deleting first means a stale file can never
        ' pass a read-back check.
        File.Delete(mapPath)
        Return mapPath
    End Function
    Private Function Save() As String
        Dim mapPath As String = NewPath("saved.map")
        ' SaveFile is given the path directly, so no dialog is shown.
        Run("SaveFile", mapPath)
        Return File.ReadAllText(mapPath)
    End Function
    ''' <summary>Opens a map written with CRLF line ends and returns the messages it showed.</summary>
    Private Function Open(ParamArray lines() As String) As List(Of String)
        Dim mapPath As String = NewPath("open.map")
        ' The lines are joined with CRLF and no line end follows the last one.
        File.WriteAllText(mapPath, String.Join(vbCrLf, lines))
        Return Modal(Sub() Run("OpenFile", mapPath))
    End Function
    ''' <summary>
    ''' The map a new form writes: the defaults and the start marker, with no object lines.
    ''' </summary>
    Private Const DefaultMap As String = "Name: Untitled" & vbCrLf & "Author: Anonymous" & vbCrLf & vbCrLf & "Width: 1000" & vbCrLf & "Height: 1000" & vbCrLf & "Background: Music1" & vbCrLf & vbCrLf & "Start Location: 50, 50" & vbCrLf & "Direction: Right" & vbCrLf & vbCrLf

    <Fact>
    Public Sub StartPlacesTheMarkerAndFillsTheLists()
        ' A new form holds only the start marker.
        Assert.Equal({"Rayman"}, Names())
        Assert.Equal(New Point(50, 50), LevelPos(0))
        Assert.Equal("X: 50     Y: 50", GetV("Label2").Text)
        Assert.Equal({"Cave 2", "Cave 3", "Cave 6", "Image 1", "Jungle 1", "Jungle 2", "Music 1", "Music 3", "Music 4"}, Texts("ListView1"))
        Assert.Equal({"Music 1"}, Texts("ListView1", True))
        Assert.Equal({"Music Land 1", "Recorder 1"}, Texts("ListView3"))
        Assert.Equal({"Treble Clef"}, Texts("ListView4"))
        ' The frame is 2 px larger than the 1000 by 1000 level. The Save As test relies on the
        ' same rule, writing frame.Width - 2 as the width.
        Assert.Equal(New Size(1002, 1002), GetV("PictureBox2").Size)
        Assert.Equal(DefaultMap, Save())
    End Sub

    <Fact>
    Public Sub CheckingABackgroundUnchecksTheOthers()
        Dim backgrounds As ListView = GetV("ListView1")
        ' Checking Cave 6 unchecks Music 1, so only one background is ever checked.
        backgrounds.Items(2).Checked = True
        Assert.Equal({"Cave 6"}, Texts("ListView1", True))
        ' Unchecking the only checked background is undone, so a background always stays chosen.
        backgrounds.Items(2).Checked = False
        Assert.Equal({"Cave 6"}, Texts("ListView1", True))
        ' The saved name drops the space, so "Cave 6" is written as "Cave6".
        Assert.Contains("Background: Cave6" & vbCrLf, Save())
    End Sub

    <Theory>
    <InlineData("ListView3", 1, "Recorder 1")>
    <InlineData("ListView4", 0, "Treble Clef")>
    Public Sub DraggedItemFollowsThePointerUntilReleased(list As String, item As Integer, name As String)
        PointAt(300, 300)
        ' The new placement is index 1, right after the start marker, and it sits at the pointer.
        Run(list & "_ItemDrag", GetV(list), New ItemDragEventArgs(MouseButtons.Left, GetV(list).Items(item)))
        Assert.Equal(name, P(1).Name)
        Assert.Equal(New Point(300, 300), P(1).Picture.Location)
        PointAt(400, 350)
        Run("Timer1_Tick")
        Assert.Equal(New Point(400, 350), P(1).Picture.Location)
        ' After the release, the tick at 500, 500 leaves the item where it was dropped.
        Release(list)
        PointAt(500, 500)
        Run("Timer1_Tick")
        Assert.Equal(New Point(400, 350), P(1).Picture.Location)
    End Sub

    <Fact>
    Public Sub WheelSelectsOneIndexANotchWithinTheList()
        ' Two lands are dropped as placements 1 and 2.
        Drop("ListView3", 0, 300, 300)
        Drop("ListView3", 0, 400, 300)
        ' A click on a list item gives it the focus, and the host hands the wheel to it and each parent.
        Dim list As ListView = GetV("ListView3")
        ' The third tab is brought forward before the real click on ListView3.
        GetV("TabControl1").SelectedIndex = 2
        Application.DoEvents()
        Dim item As Point = list.PointToScreen(list.Items(0).Bounds.Location + New Size(5, 5))
        ' Under X11, button 5 is one notch of wheel down, so the click is followed by a single
        ' notch.
        Process.Start(New ProcessStartInfo("xdotool", "search --name """ & F.Text & """ windowfocus mousemove " & item.X & " " & item.Y & " click 1 click 5") With {.UseShellExecute = False}).WaitForExit()
        ' 30 pumps, 10 ms apart, give the X events time to reach the form.
        For i = 1 To 30
            Threading.Thread.Sleep(10)
            Application.DoEvents()
        Next
        Assert.Equal("Selected Index: 1", GetV("Label1").Text)
        ' Wheel deltas of 120 make one notch. Three notches down from 1 stop at 0, and five
        ' notches up stop at 2, the last index.
        Run("MouseWheelSelect", -360)
        Assert.Equal(0, GetV("SelectedIndex"))
        Run("MouseWheelSelect", 600)
        Assert.Equal(2, GetV("SelectedIndex"))
        Assert.Equal(P(2).Picture.Location, GetV("Overlay").Location)
    End Sub

    <Fact>
    Public Sub DraggingMovesTheLandAndItsTrees()
        ' Open leaves the last placement, here the tree, selected, so one notch down selects the
        ' land.
        Open("MusicLand1: 100, 300, 8, 1", "FluteTree1: 185, 143, 0")
        Run("MouseWheelSelect", -120)
        ' The land moves from 100, 300 to 140, 330, and its tree moves by the same 40, 30, from
        ' 185, 143 to 225, 173.
        DragSelected(10, 60, 40, 30)
        Assert.Equal(New Point(140, 330), LevelPos(1))
        Assert.Equal(New Point(225, 173), LevelPos(2))
        Assert.Equal(0, GetV("movestate"))
    End Sub

    <Fact>
    Public Sub TreeSlidesByWholeColumnsWithinItsLandAndAwayFromOtherTrees()
        ' Columns are 32 px apart from 185 on this land, so the tree at 313 is on column 4 and the
        ' one at 185 is on column 0.
        Open("MusicLand1: 100, 300, 8, 1", "FluteTree1: 313, 143, 0", "FluteTree1: 185, 143, 0")
        ' 70 px is two columns, but column 2 would come within three of the tree at 4.
        DragSelected(10, 10, 70, 0)
        ' The tree lands on column 1, at 185 + 32 = 217.
        Assert.Equal(New Point(217, 143), LevelPos(3))
        Assert.Equal(1, P(3).LockedDisplacement)
        ' A 200 px pull left stops at column 0.
        DragSelected(10, 10, -200, 0)
        Assert.Equal(0, P(3).LockedDisplacement)
        Run("MouseWheelSelect", -120)
        ' The tree at column 4 is pulled 300 px right and stops at column 5 on this 8-column land.
        DragSelected(10, 10, 300, 0)
        Assert.Equal(5, P(2).LockedDisplacement)
    End Sub

    <Fact>
    Public Sub DragBarsResizeLandRecorderSegmentsAndTrunks()
        Open("MusicLand1: 100, 300, 3, 1", "Recorder1: 600, 300, 1, 1, 1, 1, 2", "FluteTree1: 185, 143, 0")
        ' Two notches down move from the tree at 3 to the land at 1.
        Run("MouseWheelSelect", -240)
        ' The land's side bar at x 222, pulled 70 px right, raises its size from 3 to 5.
        DragSelected(222, 50, 70, 0)
        Assert.Equal(5, P(1).SizeX)
        ' The bottom bar at y 110, pulled 64 px down, raises the height from 1 to 3.
        DragSelected(50, 110, 0, 64)
        Assert.Equal({3}, P(1).SizeY)
        Assert.Equal(New Size(288, 176), P(1).Picture.Size)
        ' The recorder's second segment ends at 180 px; its bar lies 2 px above.
        Run("MouseWheelSelect", 120)
        DragSelected(30, 178, 0, 32)
        Assert.Equal({1, 3}, P(2).SizeY)
        ' The tree's bar is at its top: dragging up adds trunk and keeps the base on the land.
        Run("MouseWheelSelect", 120)
        ' The 64 px pull up adds two trunk steps, and the top moves from 143 to 79 while the base
        ' stays put.
        DragSelected(20, 98, 0, -64)
        Assert.Equal({2}, P(3).SizeY)
        Assert.Equal(New Point(185, 79), LevelPos(3))
    End Sub

    <Fact>
    Public Sub ResizingStopsAtTheTreesAndAtZero()
        Open("MusicLand1: 100, 300, 8, 1", "FluteTree1: 313, 143, 0", "Recorder1: 600, 300, 1, 1, 0, 2")
        ' The recorder, selected after Open, has its bar pulled 300 px up, and its size stops at
        ' 0.
        DragSelected(30, 114, 0, -300)
        Assert.Equal({0}, P(3).SizeY)
        Run("MouseWheelSelect", -240)
        ' With the tree on column 4, a 300 px pull left still leaves the land at size 7.
        DragSelected(382, 50, -300, 0)
        Assert.Equal(7, P(1).SizeX)
    End Sub

    <Fact>
    Public Sub ChangeDirectionTurnsTheStartMarker()
        ' While the start marker is selected, the menu offers only this entry.
        Assert.Equal({"Change Direction"}, MenuTexts())
        Menu("Change Direction")
        Assert.Equal(0, GetV("RaymanDirection"))
        ' The marker shows the first Rayman image after the turn.
        Assert.Equal(CType(GetV("Rayman")(0), Bitmap).GetPixel(5, 5), CType(P(0).Picture.Image, Bitmap).GetPixel(5, 5))
        Assert.Contains("Direction: Left", Save())
    End Sub

    <Fact>
    Public Sub AddFluteTreeIsOfferedWhileAColumnIsFree()
        ' A land of 2 columns has no free column, so the menu is empty.
        Open("MusicLand1: 100, 300, 2, 1")
        Assert.Empty(MenuTexts())
        Open("MusicLand1: 100, 300, 6, 1")
        Menu("Add Flute Tree")
        Assert.Equal({"Rayman", "Music Land 1", "Flute Tree 1"}, Names())
        ' The first tree goes to column 0, at 185, 143.
        Assert.Equal(New Point(185, 143), LevelPos(2))
        Run("MouseWheelSelect", -120)
        Menu("Add Flute Tree")
        ' The next tree skips columns 1 and 2, which lie within three of column 0, and goes to
        ' column 3 at 185 + 96 = 281.
        Assert.Equal({1, 3}, {P(3).LockedIndex, P(3).LockedDisplacement})
        Assert.Equal(New Point(281, 143), LevelPos(3))
        Run("MouseWheelSelect", -240)
        ' With trees on columns 0 and 3 of 6, the land has no free column left.
        Assert.Empty(MenuTexts())
    End Sub

    <Fact>
    Public Sub NextFreeSpaceRescansUntilNoTreeIsInTheWay()
        Open("MusicLand1: 100, 300, 8, 1", "FluteTree1: 313, 143, 0", "FluteTree1: 185, 143, 0")
        ' Trees on columns 4 and 0 leave no column of the 8 free, so the result is -1.
        Assert.Equal(-1, Run("NextFreeSpace", 1))
        Open("MusicLand1: 100, 300, 8, 1", "FluteTree1: 313, 143, 0")
        ' With only column 4 taken, column 0 is free.
        Assert.Equal(0, Run("NextFreeSpace", 1))
    End Sub

    <Fact>
    Public Sub RecorderMenuChangesRidgeBumpsAndEnding()
        Drop("ListView3", 1, 300, 300)
        ' The empty entries are separators.
        Assert.Equal({"Remove Ridge", "", "Increase Bumps", "Decrease Bumps", "", "Change Ending"}, MenuTexts())
        Menu("Remove Ridge")
        Assert.Equal("Add Ridge", MenuTexts()(0))
        Menu("Increase Bumps")
        ' One increase adds a middle segment.
        Assert.Equal({1, 2, 1}, P(1).SizeY)
        Menu("Decrease Bumps")
        Menu("Decrease Bumps")
        Assert.Equal({1}, P(1).SizeY)
        ' Two decreases leave one segment, and Decrease Bumps is then no longer offered.
        Assert.DoesNotContain("Decrease Bumps", MenuTexts())
        Menu("Add Ridge")
        Dim endings() As ToolStripMenuItem = GetV("EndTypeItems")
        Run("ChangeEnding_DropDownItemClicked", GetV("ChangeEnding"), New ToolStripItemClickedEventArgs(endings(4)))
        ' Picking the fifth ending checks it alone.
        Assert.Equal({False, False, False, False, True}, endings.Select(Function(i) i.Checked).ToArray())
        Assert.Equal(40 + 12 + 32 + 16 + 24, P(1).Picture.Height)
        Assert.Contains("Recorder1: " & LevelPos(1).X & ", " & LevelPos(1).Y & ", 1, 4, 0, 1" & vbCrLf, Save())
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheObjectWithItsTreesButNotTheStartMarker()
        ' Two lands are loaded, the tree sits on column 0 of the second land, and a treble clef
        ' follows.
        Open("MusicLand1: 100, 300, 8, 1", "MusicLand1: 500, 300, 8, 1", "FluteTree1: 585, 143, 0", "TrebleClef: 700, 50")
        ' A large pull down stops at index 0, the start marker, which can't be deleted.
        Run("MouseWheelSelect", -600)
        Assert.False(GetV("DeleteToolStripMenuItem").Enabled)
        Run("Me_KeyDown", F, New KeyEventArgs(Keys.Delete))
        Run("Me_KeyUp", F, New KeyEventArgs(Keys.Delete))
        Assert.Equal(5, Placements().Length)
        Run("MouseWheelSelect", 120)
        Run("Me_KeyDown", F, New KeyEventArgs(Keys.Delete))
        Assert.Equal({"Rayman", "Music Land 1", "Flute Tree 1", "Treble Clef"}, Names())
        ' Once the first land is gone, the tree's LockedIndex follows its land from 2 to 1.
        Assert.Equal(1, P(2).LockedIndex)
        Run("MouseWheelSelect", -240)
        Click("DeleteToolStripMenuItem_Click")
        ' Deleting the remaining land also removes its tree.
        Assert.Equal({"Rayman", "Treble Clef"}, Names())
    End Sub

    <Fact>
    Public Sub DuplicateCopiesLandWithItsTreesAndATreeToAFreeColumn()
        ' The tree at y 111 stands one trunk step (32 px) above the base at 143.
        Open("MusicLand1: 100, 300, 8, 1", "FluteTree1: 185, 111, 1")
        Run("MouseWheelSelect", -120)
        Click("DuplicateToolStripMenuItem_Click")
        Assert.Equal({"Rayman", "Music Land 1", "Flute Tree 1", "Music Land 1", "Flute Tree 1"}, Names())
        ' The copy is offset by 50, 50, so 100, 300 becomes 150, 350, and its tree goes from 185,
        ' 111 to 235, 161.
        Assert.Equal(New Point(150, 350), LevelPos(3))
        Assert.Equal(New Point(235, 161), LevelPos(4))
        ' The copied tree is locked to the new land at 3, on column 0, and keeps its trunk of 1.
        Assert.Equal({3, 0, 1}, {P(4).LockedIndex, P(4).LockedDisplacement, P(4).SizeY(0)})
        Run("MouseWheelSelect", -240)
        Click("DuplicateToolStripMenuItem_Click")
        ' The original tree, duplicated, goes to the free column 3 of its land, at x 281, and
        ' keeps y 111.
        Assert.Equal(New Point(281, 111), LevelPos(5))
        Assert.Equal({1, 3}, {P(5).LockedIndex, P(5).LockedDisplacement})
    End Sub

    <Fact>
    Public Sub PanButtonsMoveTheViewWithinBounds()
        Dim frame As PictureBox = GetV("PictureBox2")
        Dim back As PictureBox = GetV("PictureBox1")
        ' Ten presses each of Button1 and Button3 move the view as far as it goes one way.
        For i = 1 To 10
            Click("Button1_Click")
            Click("Button3_Click")
        Next
        Assert.InRange(frame.Left, 150, 199)
        Assert.InRange(frame.Top, 150, 199)
        ' A hundred presses each of Button2 and Button4 move it to the other limit.
        For i = 1 To 100
            Click("Button2_Click")
            Click("Button4_Click")
        Next
        Assert.InRange(back.Left, 851 - frame.Width, 900 - frame.Width)
        Assert.InRange(back.Top, 751 - frame.Height, 800 - frame.Height)
        ' The background and the frame move together, while positions on the level and the overlay
        ' stay with the objects.
        Assert.Equal(back.Location, frame.Location)
        Assert.Equal(New Point(50, 50), LevelPos(0))
        Assert.Equal(P(0).Picture.Location, GetV("Overlay").Location)
    End Sub

    <Fact>
    Public Sub LevelBoxesAreSavedWithTheSizeKeptInItsLimits()
        GetV("TextBox1").Text = "My Level"
        ' A blank author is not saved, and "Anonymous" is kept.
        GetV("TextBox4").Text = "  "
        ' A width of 100 is raised to the lower limit of 480.
        GetV("TextBox2").Text = "100"
        GetV("TextBox3").Text = "5000"
        ' A height of "x" is not numeric, so the 5000 before it is kept.
        GetV("TextBox3").Text = "x"
        Assert.StartsWith("Name: My Level" & vbCrLf & "Author: Anonymous" & vbCrLf & vbCrLf & "Width: 480" & vbCrLf & "Height: 5000" & vbCrLf, Save())
        GetV("TextBox2").Text = "20000"
        GetV("TextBox3").Text = "20000"
        ' Both sizes are lowered to 15000.
        Assert.Contains("Width: 15000" & vbCrLf & "Height: 15000" & vbCrLf, Save())
    End Sub

    <Fact>
    Public Sub SaveAsAndBothSavesWriteTheMapFile()
        Drop("ListView3", 1, 300, 300)
        Dim frame As PictureBox = GetV("PictureBox2")
        Dim mapPath As String = NewPath("save-as.map")
        ' Save As shows a dialog, and Modal types mapPath into it.
        Assert.Equal({"Save As"}, Modal(Sub() Click("SaveAsToolStripMenuItem_Click"), mapPath))
        Assert.Equal("Name: Untitled" & vbCrLf & "Author: Anonymous" & vbCrLf & vbCrLf & "Width: " & (frame.Width - 2) & vbCrLf & "Height: " & (frame.Height - 2) & vbCrLf & "Background: Music1" & vbCrLf & vbCrLf &
                     "Start Location: 50, 50" & vbCrLf & "Direction: Right" & vbCrLf & vbCrLf & "Recorder1: " & LevelPos(1).X & ", " & LevelPos(1).Y & ", 1, 1, 1, 1, 2" & vbCrLf, File.ReadAllText(mapPath))
        GetV("TextBox1").Text = "Toolbar"
        ' After Save As, the toolbar button and Save write to the same path with no dialog.
        Assert.Empty(Modal(Sub() Click("ToolStripButton3_Click")))
        Assert.StartsWith("Name: Toolbar", File.ReadAllText(mapPath))
        GetV("TextBox1").Text = "Menu"
        Assert.Empty(Modal(Sub() Click("SaveToolStripMenuItem_Click")))
        Assert.StartsWith("Name: Menu", File.ReadAllText(mapPath))
    End Sub

    <Fact>
    Public Sub OpenRebuildsTheLevelAndReportsWhatItCannotLoad()
        ' The last entry is empty, so the join ends with a line end. The tree at 249 is on column
        ' 2 (185 + 64), and the one at 1145 is on column 30 (185 + 960).
        Dim lines() As String = {"Name: Open Test", "Author: Someone", "", "Width: 2000", "Height: 800", "Background: Jungle2", "", "Start Location: 10, 20", "Direction: Left", "",
            "MusicLand1: 100, 300, 8, 1", "FluteTree1: 249, 111, 1", "Recorder1: 500, 100, 0, 3, 2, 1, 0, 2", "TrebleClef: 700, 50",
            "MusicLand1: 100, 600, 40, 1", "FluteTree1: 1145, 411, 1", ""}
        Dim mapPath As String = NewPath("level.map")
        ' 250 is on no column, so that tree has no land, and "x" is not numeric. Both lines are
        ' dropped and reported.
        File.WriteAllText(mapPath, String.Join(vbCrLf, lines) & "FluteTree1: 250, 111, 1" & vbCrLf & "Recorder1: 1, x, 0")
        Assert.Equal({"Open", "Error: Recorder 1: Unable to load. Please check that the values are numeric.",
                      "Error: Flute Tree 1: Unable to load. Could not determine the land that it is connected to."}, Modal(Sub() Click("ToolStripButton2_Click"), mapPath))
        Assert.Equal({"Rayman", "Music Land 1", "Flute Tree 1", "Recorder 1", "Treble Clef", "Music Land 1", "Flute Tree 1"}, Names())
        Assert.Equal({1, 2, 5, 30}, {P(2).LockedIndex, P(2).LockedDisplacement, P(6).LockedIndex, P(6).LockedDisplacement})
        ' Saving again gives back exactly the lines that loaded.
        Assert.Equal(String.Join(vbCrLf, lines), Save())
        Assert.Equal(mapPath, GetV("SavePath"))
    End Sub

    <Fact>
    Public Sub OpenReadsAMapWithLfLineEnds()
        Dim mapPath As String = NewPath("lf.map")
        ' LF line ends with no blank lines, and no Height, Background or start lines.
        File.WriteAllText(mapPath, "Name: Lf" & vbLf & "Author: Me" & vbLf & "Width: 2000" & vbLf & "TrebleClef: 700, 50" & vbLf)
        Assert.Equal({"Open"}, Modal(Sub() Click("OpenToolStripMenuItem_Click"), mapPath))
        Assert.Equal({"Rayman", "Treble Clef"}, Names())
        ' The save writes CRLF and puts a blank line after Author.
        Assert.StartsWith("Name: Lf" & vbCrLf & "Author: Me" & vbCrLf & vbCrLf & "Width: 2000" & vbCrLf, Save())
    End Sub

    <Fact>
    Public Sub OpenFallsBackToTheDefaultStartOnABadLocation()
        ' With no comma, the start location can't be read, and the marker keeps 50, 50.
        Assert.Equal({"Error: Rayman Start Location: Unable to load. Please check that the values are numeric. Default start position used"}, Open("Start Location: 10 20"))
        Assert.Equal(New Point(50, 50), LevelPos(0))
    End Sub

    <Fact>
    Public Sub NewGoesBackToTheStartMarkerAndDefaults()
        Open("Name: Old", "Width: 3000", "Height: 3000", "Background: Cave2", "Start Location: 5, 5", "Direction: Left", "TrebleClef: 700, 50")
        ' New clears the objects, the save path and every level setting.
        Click("ToolStripButton1_Click")
        Assert.Equal({"Rayman"}, Names())
        Assert.Equal("", GetV("SavePath"))
        Assert.Equal(DefaultMap, Save())
    End Sub

    <Fact>
    Public Sub StatusBarShowsThePointerAndTheCursorMarksADragBar()
        Dim frame As Point = GetV("PictureBox2").Location
        PointAt(frame.X + 30, frame.Y + 40)
        Run("Timer2_Tick", Nothing, EventArgs.Empty)
        ' The status bar counts the pointer from the frame's corner.
        Assert.Equal("Mouse Position: 30, 40", GetV("ToolStripStatusLabel1").Text)
        Open("MusicLand1: 100, 300, 3, 1")
        Dim o As Point = GetV("Overlay").Location
        PointAt(o.X + 222, o.Y + 50)
        Run("Timer2_Tick", Nothing, EventArgs.Empty)
        ' The land's side bar, at x 222, shows the left-right split cursor.
        Assert.Equal(Cursors.VSplit, GetV("Overlay").Cursor)
        PointAt(o.X + 50, o.Y + 110)
        Run("Timer2_Tick", Nothing, EventArgs.Empty)
        Assert.Equal(Cursors.HSplit, GetV("Overlay").Cursor)
        Run("Overlay_MouseMove", GetV("Overlay"), New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
        ' MouseMove copies the overlay's cursor to the pointer.
        Assert.Equal(Cursors.HSplit, Cursor.Current)
        PointAt(o.X + 50, o.Y + 150)
        Run("Timer2_Tick", Nothing, EventArgs.Empty)
        ' Off the bars, both cursors go back to the default.
        Assert.Equal({Cursors.Default, Cursors.Default}, {GetV("Overlay").Cursor, Cursor.Current})
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramsBoxAndExitCloses()
        ' Single confirms exactly one box was shown.
        Assert.Contains("Created By: ", Modal(Sub() Click("AboutToolStripMenuItem_Click")).Single())
        Click("ExitToolStripMenuItem_Click")
        ' Exit disposes the form. Dispose still stops Timer1 and disposes it again afterwards.
        Assert.True(F.IsDisposed)
    End Sub
End Class
