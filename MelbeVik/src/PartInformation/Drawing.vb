Imports System
Imports MelbeVik.Helpers.Data
Imports System.IO

Namespace PartInformation

    ''' <summary>
    ''' Drawing Class
    ''' </summary>
    ''' <remarks>
    ''' Exposes the information about a Drawing within the QuadeFen System.
    ''' </remarks>
    Public Class DriveDrawing
        Inherits MarshalByRefObject

        Private MyDrawingFileName As String
        Private MyDrawingResult As String
        Private MyNewName As String
        Private MyAssemblyName As String
        Private MyCreateEdrawing As Boolean
        Private MyDrawingID As Long
        Private MySpecificationName As String
        Private MySpecificationID As Long

        ''' <summary>
        ''' Create a clone of this object.
        ''' </summary>
        ''' <returns>The new cloned object</returns>
        Public Function Clone() As DriveDrawing
            ' Copies every field, including DrawingResult, whose property is private and cannot be
            ' set from outside the class.
            Dim newObj As New DriveDrawing
            newObj.MyDrawingFileName = Me.MyDrawingFileName
            newObj.MyDrawingResult = Me.MyDrawingResult
            newObj.MyNewName = Me.MyNewName
            newObj.MyAssemblyName = Me.MyAssemblyName
            newObj.MyCreateEdrawing = Me.MyCreateEdrawing
            newObj.MyDrawingID = Me.MyDrawingID
            newObj.MySpecificationName = Me.MySpecificationName
            newObj.MySpecificationID = Me.MySpecificationID
            Return newObj
        End Function

        ''' <summary>
        ''' Get the ID of the Drawing.
        ''' </summary>
        ''' <value></value>
        ''' <returns>The ID of the Drawing.</returns>
        ''' <remarks></remarks>
        Public Property DrawingID() As Long
            Get
                Return MyDrawingID
            End Get
            Set(ByVal Value As Long)
                MyDrawingID = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or Sets the File Name of the Drawing.  The File Name is a combination of the Drawing Template Name
        ''' used by QuadeFen and an optional prefix or suffix that can be set in the Drawing Groups.
        ''' </summary>
        ''' <returns>String</returns>
        Public Property DrawingFileName() As String
            Get
                Return MyDrawingFileName
            End Get
            Set(ByVal Value As String)
                MyDrawingFileName = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or Sets the new name that has been specified for use in the design, if no name was specified
        ''' it will be the same as the Template Name + Prefix/Suffix.
        ''' </summary>
        ''' <returns>String</returns>
        Public Property NewName() As String
            Get
                Return MyNewName
            End Get
            Set(ByVal Value As String)
                MyNewName = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or Sets the Drawing Result after the Drawing has been processed.
        ''' </summary>
        ''' <returns>String</returns>
        Private Property DrawingResult() As String
            Get
                Return MyDrawingResult
            End Get
            Set(ByVal Value As String)
                MyDrawingResult = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the name of the Drawing Template which has been used at design time.
        ''' </summary>
        ''' <returns>String</returns>
        Public Property SpecificationName() As String
            Get
                Return MySpecificationName
            End Get
            Set(ByVal Value As String)
                MySpecificationName = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the ID of the Drawing Template which has been used at design time.
        ''' </summary>
        ''' <returns>Long</returns>
        Public Property SpecificationID() As Long
            Get
                Return MySpecificationID
            End Get
            Set(ByVal Value As Long)
                MySpecificationID = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the Name of the Assembly to which this Drawing belongs so it can be distinguishing in a
        ''' Design Assembly which contains multiple Part within its Tree (Multi-part Designs).
        ''' </summary>
        ''' <returns>String</returns>
        ''' <remarks>
        ''' When this is used within a running design, this value will be returned if the design uses 
        ''' multiple Part within its Tree.  Ie., Multi-part Designs.
        ''' </remarks>
        Public Property AssemblyName() As String
            Get
                Return MyAssemblyName
            End Get
            Set(ByVal Value As String)
                MyAssemblyName = Value
            End Set
        End Property


        ''' <summary>
        ''' Disable the Remoting Lifetime Service.
        ''' </summary>
        ''' <returns>Nothing</returns>
        ''' <remarks>
        ''' Required to disable the Remoting Lifetime Service so .Net Remoting does not try
        ''' and reconnect to the Server after it has expired.
        ''' </remarks>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Collection to hold Drawing objects.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class DriveDrawingCollection
        Inherits System.Collections.ReadOnlyCollectionBase
        Private MyAssemblyName As String
        Private mDatabase As Group

        Private Const SQL_GET_ASSEMBLYTYPE_FROM_DRAWING As String = "SELECT [AssemblyType] FROM [QuadeFenDrawings] WHERE [DrawingFileName] = {0}"
        Private Const SQL_GET_ALL_DRAWINGS As String = "SELECT [DrawingFileName], [QuadeFenDrawingsID], [EDrawing], [Unit] FROM [QuadeFenDrawings]"
        Private Const SQL_GET_ALL_DRAWINGS_FOR_ASSEMBLYTYPE As String = "SELECT [DrawingFileName], [QuadeFenDrawingsID], [EDrawing], [Unit] FROM [QuadeFenDrawings] WHERE [AssemblyType] = {0}"
        Private Const SQL_GET_DRAWING_FROM_ASSEMBLYTYPE_AND_DRAWING As String = "SELECT [DrawingFileName], [QuadeFenDrawingsID], [EDrawing], [Unit] FROM [QuadeFenDrawings] WHERE [AssemblyType] = {0} AND [DrawingFileName] = {1}"

        Public Sub New(ByVal database As Group)
            mDatabase = database
        End Sub

        ''' <summary>
        ''' Gets the Drawing at the specified index.
        ''' </summary>
        ''' <remarks></remarks>
        Default Public Overloads Property Item(ByVal index As Integer) As DriveDrawing
            Get
                Return CType(Me.InnerList(index), DriveDrawing)
            End Get
            Set(ByVal Value As DriveDrawing)
                Me.InnerList(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the Drawing with the specified name.  The name is grabbed from the file name of the Drawing.
        ''' </summary>
        ''' <remarks>This property is useful if you know the name of the Drawing you want to look for in the collection</remarks>
        Default Public Overloads ReadOnly Property Item(ByVal FileName As String) As DriveDrawing
            Get
                ' Returns the first drawing with an equal DrawingFileName; later duplicates are
                ' never reached.
                For Each drawing As DriveDrawing In Me
                    If drawing.DrawingFileName = FileName Then
                        Return drawing
                    End If
                Next
                ' return nothing if never found
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Add a Drawing to the Drawing Collection (should only be used internally).
        ''' </summary>
        ''' <param name="item"></param>
        ''' <returns>A boolean value which indicates success or failure.</returns>
        ''' <remarks>This method is used internally to add a Drawing to the collection.  It should not be used a programatically.
        ''' </remarks>
        Public Function Add(ByVal item As DriveDrawing) As Boolean
            ' A failure to add is reported as False rather than as an exception.
            Try
                Me.InnerList.Add(item)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Removes the Drawing at the specified index from the collection (should only be used internally).
        ''' </summary>
        ''' <param name="index"></param>
        ''' <remarks>This method is used internally to remove a Drawing from the collection.  It should not be used a programatically.
        ''' </remarks>
        Public Sub Remove(ByVal index As Integer)
            ' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException.
            Me.InnerList.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' Removes the Drawing that has been specified from the collection.
        ''' </summary>
        ''' <param name="item">The Drawing to remove.</param>
        ''' <remarks>This method is used internally to remove a Drawing from the collection.  It should not be used a programatically.
        ''' </remarks>
        Public Sub Remove(ByVal item As DriveDrawing)
            ' ArrayList.Remove compares with Equals, which DriveDrawing does not override. Only
            ' this same instance is removed, not a Clone of it. With no match the list is
            ' unchanged.
            Me.InnerList.Remove(item)
        End Sub

        ''' <summary>
        ''' Get the Assembly Name of the Assembly from which the Specifications root.
        ''' </summary>
        ''' <value></value>
        ''' <returns>The Assembly Name of the Assembly from which the Specifications root.</returns>
        ''' <remarks>
        ''' The Assembly Name is used within QuadeFen to determine the type of an Assembly.
        ''' </remarks>
        Public Property AssemblyName() As String
            Get
                Return MyAssemblyName
            End Get
            Set(ByVal Value As String)
                MyAssemblyName = Value
            End Set
        End Property

        Public Sub Delete(ByVal DrawingFileName As String, ByVal AssemblyName As String)

            Dim sql As String
            sql = "SELECT [QuadeFenDrawingsID] FROM [QuadeFenDrawings] WHERE [DrawingFileName] = '" & DatabaseUtil.SqlSafe(DrawingFileName) & "'"
            Dim IDNumber As Long
            Using dr As IDataReader = mDatabase.DbGetReader(sql)
                Do While dr.Read()
                    IDNumber = DInt(dr("QuadeFenDrawingsID"))
                Loop
            End Using
            ' Only the row for this assembly type and file name is deleted. The same file name
            ' under other assembly types stays, and OutputData is not touched, unlike in the
            ' deletion pass in Save.
            sql = "DELETE FROM [QuadeFenDrawings] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(AssemblyName) & "' AND [DrawingFileName] = '" & DatabaseUtil.SqlSafe(DrawingFileName) & "'"
            mDatabase.DbExecute(sql)

        End Sub

        Public Function Open(ByVal AssemblyNameIn As String) As DriveDrawingCollection

            ' Clearing first makes repeated calls replace the contents instead of appending to
            ' them.
            Me.InnerList.Clear()

            ' Save matches against the assembly name set here, so Open or the AssemblyName
            ' property must run before Save.
            MyAssemblyName = AssemblyNameIn

            Dim sql As String = Group.DbBuildQuery(SQL_GET_ALL_DRAWINGS_FOR_ASSEMBLYTYPE, MyAssemblyName)

            Using dr As IDataReader = mDatabase.DbGetReader(sql)

                Do While dr.Read()

                    Dim drawing As New DriveDrawing

                    drawing.AssemblyName = MyAssemblyName
                    ' Only the file name and ID are filled in; the other selected columns are not
                    ' read here.
                    drawing.DrawingFileName = DStr(dr("DrawingFileName"))
                    drawing.DrawingID = DInt(dr("QuadeFenDrawingsID"))
                    Me.Add(drawing)

                Loop

            End Using

            ' Returns this same instance, not a new collection.
            Return Me

        End Function

        Friend Sub Save(ByVal AllDrawings As Boolean)

            ' Adds a QuadeFenDrawings row for each listed drawing that has none for this assembly
            ' type. When AllDrawings is True, it then deletes the rows for this assembly type
            ' whose file name is not in the list. Existing rows are never updated, and IDs of new
            ' rows are not written back to DrawingID.
            Dim DrawingName As String
            Dim QuadeFenDrawingsID As Long
            Dim sqlStmt As String
            Dim MissingFromList As Boolean = False

            For Each drw As DriveDrawing In Me

                DrawingName = drw.DrawingFileName

                Dim sql As String = "SELECT COUNT(*) FROM [QuadeFenDrawings] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [DrawingFileName] = '" & DatabaseUtil.SqlSafe(DrawingName) & "'"
                Dim dbCount As Integer = mDatabase.DbGetValue(Of Integer)(sql, 0)
                If dbCount = 0 Then
                    sqlStmt = "INSERT INTO [QuadeFenDrawings] ([DrawingFileName], [AssemblyType]) VALUES ('" & DatabaseUtil.SqlSafe(DrawingName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "')"
                    mDatabase.DbExecute(sqlStmt)
                End If

            Next

            ' With AllDrawings False, Save only adds rows and never deletes any.
            If AllDrawings = False Then
                Exit Sub
            End If

            Using dr As IDataReader = mDatabase.DbGetReader("SELECT [DrawingFileName], [QuadeFenDrawingsID] FROM [QuadeFenDrawings] WHERE [AssemblyType] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")

                Do While dr.Read()
                    ' Each database row is assumed missing until a listed drawing with the same
                    ' file name is found, and the flag is reset for every row.
                    MissingFromList = True
                    DrawingName = DStr(dr("DrawingFileName"))
                    QuadeFenDrawingsID = DInt(dr("QuadeFenDrawingsID"))
                    For Each drw As PartInformation.DriveDrawing In Me
                        If drw.DrawingFileName = DrawingName Then
                            MissingFromList = False
                            Exit For
                        End If
                    Next
                    If MissingFromList = True Then
                        mDatabase.DbExecute("DELETE FROM QuadeFenDrawings WHERE [DrawingFileName] ='" & DatabaseUtil.SqlSafe(DrawingName) & "' AND [AssemblyType] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")
                        ' The output data is keyed by the fixed field name "Drawing Name" and the
                        ' file name without its extension. For example, "Sheet1.dwg" clears the
                        ' rows with AssemblyName "Sheet1".
                        mDatabase.DbExecute("DELETE FROM OutputData WHERE FieldName='" & DatabaseUtil.SqlSafe("Drawing Name") & "' AND AssemblyName = '" & DatabaseUtil.SqlSafe(System.IO.Path.GetFileNameWithoutExtension(DrawingName)) & "'")
                    End If
                Loop

            End Using

        End Sub

        Public Function GetOriginalName(ByVal NewNameIn As String) As String
            ' Get the original name of the Drawing from its (potentially) new name
            Dim RetVal As String
            Dim AssemblySet As String

            Dim sql As String = "SELECT [AssemblySet] FROM [FileRegister] WHERE [Description] = '" & DatabaseUtil.SqlSafe(NewNameIn) & "'"
            ' When no row matches, the String.Empty default returns the input unchanged. A stored
            ' empty AssemblySet has the same effect.
            AssemblySet = mDatabase.DbGetValue(Of String)(sql, String.Empty)

            If AssemblySet = "" Then
                RetVal = NewNameIn
            Else
                RetVal = AssemblySet
            End If

            Return RetVal

        End Function

        Public Function RelocateDrawing(ByVal AssemblyType As String, ByVal OldDrawingFileName As String, ByVal NewDrawingFileName As String) As Boolean

            ' The placeholders follow argument position: {0} is the old name, {1} the assembly
            ' type and {2} the new name, matching the DbBuildQuery call below. Only rows of the
            ' given assembly type are renamed, and True is returned even when none match.
            Dim sql As String = "UPDATE [QuadeFenDrawings] SET [DrawingFileName] = {2} WHERE [DrawingFileName] = {0} AND [AssemblyType] = {1}"
            mDatabase.DbExecute(Group.DbBuildQuery(sql, OldDrawingFileName, AssemblyType, NewDrawingFileName))

            Return True

        End Function

    End Class

End Namespace
