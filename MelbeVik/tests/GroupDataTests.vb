''' <summary>
''' The project database through Engine, as SWTaskPane and the capture pages use it, on the OleDb
''' stand-in (SQLite).
''' </summary>
Public Class GroupDataTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own fresh database file in the temporary folder.
    ''' </summary>
    Private ReadOnly mPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".mdb")
    Private ReadOnly mEngine As New Engine

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The group is closed before the file is deleted so that the file is no longer held open.
        mEngine.CloseGroup()
        File.Delete(mPath)
    End Sub

    ' Reopens the file, as WelcomePage does with an existing database.
    Private Function Reopen() As Group
        mEngine.CloseGroup()
        mEngine.OpenGroup(mPath)
        Return mEngine.Group
    End Function

    ' As SWTaskPane does for a model the database does not know yet.
    Private Function AddFrame() As DrivePart
        ' A model the database does not know yet reads back as Nothing, and only then is it added.
        Assert.Null(mEngine.Group.GetDrivePart("Frame", DrivePart.OpenStyle.All))
        Return mEngine.Group.AddDrivePart("/models/Frame.SLDASM", "Frame")
    End Function

    <Fact>
    Public Sub NewGroupIsCreatedAndOpenedAgain()
        mEngine.CreateGroup(mPath)
        AddFrame()

        Assert.Equal("/models/Frame.SLDASM", Reopen().GetAllAssemblyTypes()("Frame").AssemblyFileName)
    End Sub

    <Fact>
    Public Sub ProjectIsStoredAndReadBack()
        mEngine.CreateGroup(mPath)
        Dim group As Group = mEngine.Group
        Dim part As DrivePart = AddFrame()
        ' Each Add returns True when its row is stored. SaveDrawing writes the drawing list, so
        ' the drawing is still there after Reopen.
        Assert.True(group.AddDimension(part, "Width", "D1@Sketch1@Frame"))
        Assert.True(group.AddFeature(part, "Hole", "Cut-Extrude1"))
        Assert.True(group.AddCustomProperty(part, "Material", "Frame"))
        Assert.True(group.AddDrawing(part, "/models/Frame.SLDDRW"))
        Assert.True(group.SaveDrawing(part))

        ' Every value is read back from a reopened file, not from memory.
        part = Reopen().GetDrivePart("Frame", DrivePart.OpenStyle.All)
        Assert.Equal("D1@Sketch1@Frame", part.Dimensions("Width").ParameterName)
        Assert.Equal("Cut-Extrude1", part.Features("Hole").ParameterName)
        Assert.Equal("Material", part.CustomProps(0).Name)
        Assert.Equal("/models/Frame.SLDDRW", part.Drawings(0).DrawingFileName)
    End Sub

    <Fact>
    Public Sub SubAssemblyRemovedFromOneParentKeepsItsOwnChildren()
        mEngine.CreateGroup(mPath)
        Dim group As Group = mEngine.Group
        group.OpenProject()
        Dim part As DrivePart = group.AddDrivePart("/models/Arm.SLDASM", "Arm")
        ' Arm sits under two parents and has its own child, Pin.
        group.AddParentChildRelationShip(part, "Left", "Arm")
        group.AddParentChildRelationShip(part, "Right", "Arm")
        group.AddParentChildRelationShip(part, "Arm", "Pin")

        ' Removing Arm from Left only drops that link, so Arm keeps Pin as its child.
        Assert.True(group.DeleteDrivePart("Arm", "Left", "", ""))
        Assert.Equal({"Pin"}, Reopen().PartInfo.ParentChildDictionary("Arm"))
    End Sub

    <Fact>
    Public Sub InputsAreAddedReorderedAndDeleted()
        mEngine.CreateGroup(mPath)
        Dim inputs As XpressInputs = mEngine.Group("Frame")
        inputs.CreateInput("Width", 1)
        ' Orders are given explicitly at creation. Save writes MinimumValue for Height.
        Dim height As XpressInput = inputs.CreateInput("Height", 2)
        height.MinimumValue = 0.25
        inputs.Save(height, "Height")

        ' Moving Height up puts it first, and deleting Width closes the gap, so Height ends up
        ' with Order 1.
        Assert.True(inputs.MoveUp("Height"))
        ' Names compare without regard to case, as in Jet.
        Assert.True(inputs.Delete("WIDTH"))

        Dim left As XpressInput() = Reopen()("Frame").GetInputs(True)
        Assert.Equal("Height", Assert.Single(left).InputName)
        Assert.Equal(1L, left(0).Order)
        Assert.Equal(0.25, left(0).MinimumValue)
    End Sub

    <Fact>
    Public Sub SpecificationValuesAreComputedFromInputValues()
        mEngine.CreateGroup(mPath)
        Dim part As DrivePart = AddFrame()
        ' The output row names the dimension Width of Frame under the key Frame.Width, and the
        ' formula is stored against that key.
        mEngine.Group.OutputData(part).AddOutputDataToTable("Frame", "Frame.Width", "Frame", "Frame", XpressOutputTypes.Dimension, "Width", "Invalid")
        mEngine.Group.StoreFormula("Frame", "Frame.Width", "=Length*2", "")
        Reopen()

        ' With Length set to 21, =Length*2 gives "42" for Frame's Width.
        mEngine.CalculationEngine.SetValue("Length", "21", False)
        Dim values As SpecificationDataCollection = mEngine.GetSpecificationValues("Frame", "Invalid")

        Assert.Equal("42", values.SelectResult("Frame", "Width", "Frame"))
    End Sub

    <Fact>
    Public Sub FileThatIsNotADatabaseFails()
        File.WriteAllText(mPath, "not a database, only text long enough to be read as a header")

        ' Opening any file that is not a database must raise DatabaseException or a type derived
        ' from it.
        Assert.ThrowsAny(Of DatabaseException)(Sub() mEngine.OpenGroup(mPath))
    End Sub
End Class
