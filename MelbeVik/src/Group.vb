Imports System.Data.OleDb
Imports System.Reflection
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports MelbeVik.PartInformation

''' <summary>
''' Wraps one Access (Jet) database file and one OleDb connection to it. Every query in the add-in
''' goes through the Db members below. It derives from MarshalByRefObject, and
''' InitializeLifetimeService returns Nothing, so a remote reference is never dropped by a lease
''' timeout.
''' </summary>
Public Class Group
  Inherits MarshalByRefObject

  Private mEngine As Engine
  ''' <summary>
  ''' One-shot retry flag shared by every Db query method. It starts False, so a failure on the very
  ''' first query after opening is thrown without a retry. After that, each call ends by setting it
  ''' back to True.
  ''' </summary>
  Private mDbRetrying As Boolean
  Private mDbConnection As IDbConnection
  ''' <summary>
  ''' Kept apart from the connection so DbGetConnection can open a fresh connection after
  ''' CloseDbConnection has set mDbConnection to Nothing.
  ''' </summary>
  Private mDbConnectionString As String
  Private mPartInfo As PartInfo
  ' Db tracing.
  Private Shared sTraceDbConnectionString As BooleanSwitch = New BooleanSwitch("DbConnectionString", Nothing, "0")
  Private Shared sTraceDbQueryString As BooleanSwitch = New BooleanSwitch("DbQueryString", Nothing, "0")
  ''' <summary>
  ''' When on, the whole call stack is traced instead of the caller and the next two frames.
  ''' </summary>
  Private Shared sTraceDbFullStack As BooleanSwitch = New BooleanSwitch("DbFullStack", Nothing, "0")
  ' Instance initialization.
  Private Sub New(ByVal engine As Engine, ByVal initialConnection As OleDbConnection)
    MyBase.New()
    Me.mEngine = engine
    Me.mDbConnection = initialConnection
    Me.mDbConnectionString = initialConnection.ConnectionString
  End Sub
  Friend Shared Function Open(ByVal engine As Engine, ByVal path As String) As Group
    ' The path is escaped so a semicolon or double quote in it cannot end the Data Source value
    ' early.
    Dim connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + EscapeConnectionStringProperty(path))
    Try
      connection.Open()
    Catch ex As Exception
      Throw New DatabaseOpenException(ex, path)
    End Try
    Try
      ' Validate and repair
      GroupValidator.Repair(connection, True)
    Catch ex As OleDbException
      If connection.State <> ConnectionState.Closed Then
        Try
          connection.Close()
        Catch
        End Try
      End If
      Throw New DatabaseException(ex.Message, ex, path)
    End Try

    Return New Group(engine, connection)
  End Function
  ''' <summary>
  ''' Creates an empty group template project database.
  ''' </summary>
  Friend Shared Function Create(ByVal engine As Engine, ByVal path As String) As Group
    ' Copy the embedded "dwtemplate.mdb" database file into the real file.
    ResourceUtility.ManifestResourceToFile("MelbeVik.dwtemplate.mdb", path)

    ' Opened the same way as in Open, against the file just copied from the embedded template.
    Dim connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + EscapeConnectionStringProperty(path))
    Try
      connection.Open()
    Catch ex As Exception
      Throw New DatabaseOpenException(ex, path)
    End Try

    ' Validate and repair
    Try
      GroupValidator.Repair(connection, False)
    Catch
      Try
        connection.Close()
      Catch
      End Try
      Throw
    End Try

    Return New Group(engine, connection)
  End Function
  ''' <summary>
  ''' Get the Part Information objects
  ''' </summary>
  Public ReadOnly Property PartInfo As PartInfo
    Get
      ' Built on first use. Base data is loaded once here; later refreshes happen only where a
      ' method asks for them.
      If (Me.mPartInfo Is Nothing) Then
        Me.mPartInfo = New PartInfo(Me)
        Me.mPartInfo.RefreshBaseData()
      End If
      Return Me.mPartInfo
    End Get
  End Property
  Public Sub OpenProject()
    Me.PartInfo.RefreshDrivePartData()
  End Sub
  ''' <summary>
  ''' Build a strign dictionary of top level assembly names and their file locations.
  ''' </summary>
  ''' <returns>Dictionary of strings of top level assembly name as a key and value as its file path</returns>
  Public Function CreateAssemblyDictionary(Optional TopLevelOnly As Boolean = False) As Dictionary(Of String, PartInfo.AssemblyTypeDetails)
    Return Me.PartInfo.TopLevelAssemblyDictionary
  End Function
  ''' <summary>
  ''' Store a formula and result 
  ''' </summary>
  ''' <param name="TopLevelAssembly">Assembly to which the formula belongs</param>
  ''' <param name="FullPath">Fully qualified path and filename for the model to which the formula belongs</param>
  ''' <param name="Formula">String value for the formula</param>
  ''' <param name="Result">String value of the result or value</param>
  ''' <remarks>An existing formula and result will be updated and new ones created</remarks>
  Public Sub StoreFormula(ByVal TopLevelAssembly As String, ByVal FullPath As String, ByVal Formula As String, ByVal Result As String)
    PartInformation.DriveOutputData.StoreFormulaAndResult(Me, TopLevelAssembly, FullPath, Formula, Result)
  End Sub
  ''' <summary>
  ''' Add a drive part to the Group database and returns an intiated DrivePart object.
  ''' </summary>
  ''' <param name="AssemblyFileName">String</param>
  ''' <param name="AssemblyName">String</param>
  ''' <returns>Returns a <see cref="DrivePart">'DrivePart' object</see></returns>
  ''' <remarks>If the part already exists, it will return nothing.</remarks>
  Public Function AddDrivePart(ByVal AssemblyFileName As String, ByVal AssemblyName As String) As DrivePart
    ' The new part is put into the PartInfo cache under the AssemblyFileName argument.
    Dim newDP As DrivePart = Me.PartInfo.Add(AssemblyFileName, AssemblyName, 0)
    Me.PartInfo.UpDateDrivePart(AssemblyFileName, newDP)
    Return newDP
  End Function
  ''' <summary>
  ''' Deletes the part from the database.
  ''' </summary>
  ''' <param name="AssemblyName">String: The name of the assembly on the disk.</param>
  ''' <param name="ParentAssemblyName">String: Not currently used. For future expasiion. Should send an empty string.</param>
  ''' <param name="ProjectName">String: Current unused. For future expansion. Should send an empty string.</param>
  ''' <param name="FullPath">String: The fully qualified name of the assembly including the file extension.</param>
  ''' <returns>A Boolean based on the success of the function.</returns>
  Public Function DeleteDrivePart(ByVal AssemblyName As String, ByVal ParentAssemblyName As String, ByVal ProjectName As String, ByVal FullPath As String) As Boolean
    Return Me.PartInfo.Delete(AssemblyName, ParentAssemblyName, ProjectName, FullPath)
  End Function
  ''' <summary>
  ''' Returns the 'DrivePart' object that represents the PartInformation file for the part.
  ''' </summary>
  ''' <param name="AssemblyName">String: The Drived Part 'AssemblyName' property.</param>
  ''' <param name="WhichStyle">DrivePart.OpenStyle Enumeration: ReadOnly - by default; Read/Write</param>
  ''' <param name="ChangeSuffix">String: Not is Use</param>
  ''' <returns>Returns a <see cref="DrivePart">'DrivePart' object</see></returns>
  Public Function GetDrivePart(ByVal AssemblyName As String, ByVal WhichStyle As DrivePart.OpenStyle, Optional ByVal ChangeSuffix As String = "") As DrivePart
    Dim DP As DrivePart = Nothing
    ' The drive part dictionary is loaded on demand if OpenProject has not loaded it yet.
    If Me.PartInfo.DrivePartDictionary Is Nothing Then Me.PartInfo.RefreshDrivePartData()
    ' Returns DP.Clone, not the cached entry itself, and Nothing when the name is not found.
    If Me.PartInfo.DrivePartDictionary.TryGetValue(AssemblyName, DP) Then Return DP.Clone Else Return Nothing
  End Function
  ''' <summary>
  ''' Get a String Dictionary of the part name and its type based on the Group database.
  ''' </summary>
  ''' <returns>Return PartInfo.AssemblyDictionary</returns>
  Public Function GetAllAssemblyTypes() As Dictionary(Of String, PartInfo.AssemblyTypeDetails)
    Return Me.PartInfo.AssemblyDictionary
  End Function
  ''' <summary>
  ''' Get the 'DriveDrawingCollection' collection belonging to the requested assembly part name.
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <returns>Returns a 'DriveDrawingCollection' collection</returns>
  Public Function GetDrawings(ByVal drivePart As DrivePart) As DriveDrawingCollection
    Return drivePart.Drawings
  End Function
  ''' <summary>
  ''' Default property, so group(projectName) works. Each read builds a new XpressInputs; nothing is
  ''' cached.
  ''' </summary>
  Default Public ReadOnly Property XpressInputs(projectName As String) As XpressInputs
    Get
      Return New XpressInputs(Me, projectName)
    End Get
  End Property
  Public ReadOnly Property XpressOutputs(projectName As String) As XpressOutputs
    Get
      Return New XpressOutputs(Me, projectName)
    End Get
  End Property
  Public ReadOnly Property OutputData(drivePart As DrivePart) As DriveOutputData
    Get
      Return drivePart.OutputData
    End Get
  End Property
  ''' <summary>
  ''' Add 'DriveCustomProp' custom property object to the 'DriveCustomPropCollection'
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="customPropertyName">String - Name of the custom propert</param>
  ''' <param name="assemblyName">String - Name of the assembly/part</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function AddCustomProperty(ByVal drivePart As DrivePart, ByVal customPropertyName As String, ByVal assemblyName As String) As Boolean
    Dim newCustomProp As New DriveCustomProp
    newCustomProp.AssemblyName = assemblyName
    newCustomProp.Name = customPropertyName
    If (drivePart.AddCustomProperty(newCustomProp)) Then
      ' The cache key here is the assemblyName argument. The other edit methods use
      ' drivePart.AssemblyType.
      Me.PartInfo.UpDateDrivePart(assemblyName, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Adds a new 'DriveDimension' dimension object
  ''' to the 'DriveDimensionCollectio' class.
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="quadeFenName">String - The 'PrettyName' (QuadeFen name)</param>
  ''' <param name="solidWorksName">String - The 'ParameterName' (SolidWorks name)</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function AddDimension(ByVal drivePart As DrivePart, ByVal quadeFenName As String, ByVal solidWorksName As String) As Boolean
    Dim newDimension As New DriveDimension
    newDimension.PrettyName = quadeFenName
    newDimension.ParameterName = solidWorksName
    If (drivePart.AddDimension(newDimension)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Add new 'DriveFeature' feature object 
  ''' to the 'DriveFeatureCollection' class.
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="quadeFenName">String - The 'PrettyName' (QuadeFen name)</param>
  ''' <param name="solidWorksName">String - The 'ParameterName' (SolidWorks name)</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function AddFeature(ByVal drivePart As DrivePart, ByVal quadeFenName As String, ByVal solidWorksName As String) As Boolean
    Dim newFeature As New DriveFeature
    newFeature.PrettyName = quadeFenName
    newFeature.ParameterName = solidWorksName
    If (drivePart.AddFeature(newFeature)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Adds new Parent and Child DrivePart release Id's
  ''' to the 'ChildPartCollection' and 'ParentPartCollection' collections
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="NewParent">String - New Parent Name</param>
  ''' <param name="NewChild">String - New Child Name</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function AddParentChildRelationShip(ByVal drivePart As DrivePart, ByVal NewParent As String, ByVal NewChild As String) As Boolean
    If (drivePart.AddParentChildRelationShip(NewParent, NewChild)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      ' Base data is reloaded after a parent/child change; the other edit methods only update the
      ' part.
      Me.PartInfo.RefreshBaseData()
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Remove a 'DriveCustomProp' custom property object 
  ''' from the 'DriveCustomPropCollection' class.
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="customPropertyName">String - Name of the custom property</param>
  ''' <param name="assemblyName">String - Name of the assembly / part</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function RemoveCustomProperty(ByVal drivePart As DrivePart, ByVal customPropertyName As String, ByVal assemblyName As String) As Boolean
    Dim newCustomProp As New DriveCustomProp
    newCustomProp.AssemblyName = assemblyName
    newCustomProp.Name = customPropertyName
    If (drivePart.RemoveCustomProperty(newCustomProp)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Removes Parent and Child DrivePart release Id's
  ''' from 'ChildPartCollection' and 'ParentPartCollection'
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="ParentName">String - Name of the Parent release</param>
  ''' <param name="chileName">String - Name of the Child release</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function RemoveParentChildRelationship(ByVal drivePart As DrivePart, ByVal ParentName As String, ByVal chileName As String) As Boolean
    If (drivePart.RemoveParentChildRelationship(ParentName, chileName)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Me.PartInfo.RefreshBaseData()
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Remove a single 'DriveDimension' from the 
  ''' 'DriveDimensionCollection' collection. 
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="WhichDimension">String - The 'PrettyName' property name of the drive dimension</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function DeleteDimension(ByVal drivePart As DrivePart, ByVal WhichDimension As String) As Boolean
    If (drivePart.RemoveDimension(WhichDimension)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Remove a single 'DriveFeature' from the 
  ''' 'DriveFeatureCollection'.
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="WhichFeature">String - The 'PrettyName' property name of the drive feature</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function DeleteFeature(ByVal drivePart As DrivePart, ByVal WhichFeature As String) As Boolean
    If (drivePart.RemoveFeature(WhichFeature)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Update the QuadeFen "PrettyName" and the SolidWorks "Address" (ParameterName) 
  ''' of a single DriveDimension in the DriveDimensionCollection
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="quadeFenName">String - The QuadeFen Name</param>
  ''' <param name="solidWorksName">String - The SolidWorks Name</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function UpdateDimension(ByVal drivePart As DrivePart, ByVal quadeFenName As String, _
                            ByVal solidWorksName As String) As Boolean
    Dim uDimension As New DriveDimension
    uDimension.PrettyName = quadeFenName
    uDimension.ParameterName = solidWorksName
    If (drivePart.UpdateDimensionAddress(uDimension)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Updates the QuadeFen "PrettyName" and the SolidWorks "Address" (ParameterName) 
  ''' of a single 'DriveFeature' in the 'DriveFeatureCollection' collection
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="quadeFenName">String - The QuadeFen Name</param>
  ''' <param name="solidWorksName">String - The SolidWorks Name</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function UpdateFeature(ByVal drivePart As DrivePart, ByVal quadeFenName As String, _
                            ByVal solidWorksName As String) As Boolean
    Dim uFeature As New DriveFeature
    uFeature.PrettyName = quadeFenName
    uFeature.ParameterName = solidWorksName
    If (drivePart.UpdateFeature(uFeature)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Adds a new drawings to the 'DriveDrawingCollection' class.
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="NewDrawingFileName">String - New drawing's file name</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function AddDrawing(ByVal drivePart As DrivePart, ByVal NewDrawingFileName As String) As Boolean
    ' Every existing drawing is removed first, so after this call the part holds only the new
    ' drawing. Removing from the last index down keeps the remaining indexes valid.
    For d As Integer = drivePart.Drawings.Count - 1 To 0 Step -1
      drivePart.Drawings.Remove(d)
    Next
    Dim newDrawing As New DriveDrawing
    newDrawing.DrawingFileName = NewDrawingFileName
    newDrawing.AssemblyName = drivePart.AssemblyType
    If (drivePart.Drawings.Add(newDrawing)) Then
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Save the 'DriveDrawingCollection' to the database.
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function SaveDrawing(ByVal drivePart As DrivePart) As Boolean
    ' Any exception from saving or updating turns into False, and the exception itself is
    ' discarded.
    Try
      drivePart.Drawings.Save(True)
      Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function
  ''' <summary>
  ''' Update the "ConfigDriven" property in the 'DrivePart'. True = Configuration Driven; False = File Name Coded
  ''' </summary>
  ''' <param name="drivePart">'DrivePart' object</param>
  ''' <param name="driven">Boolean - False is file name based otherwise True</param>
  ''' <returns>Boolean - Pass/Fail</returns>
  Public Function UpdateConfigDriven(ByVal drivePart As DrivePart, ByVal driven As Boolean) As Boolean
    drivePart.DriveConfiguration = driven
    drivePart.SetConfigDriven(driven)
    Me.PartInfo.UpDateDrivePart(drivePart.AssemblyType, drivePart)
    Return True
  End Function
  ' Close the group.
  Friend Sub Close()
    CloseDbConnection()
  End Sub
  ''' <summary>
  ''' Nothing means an infinite lease: a remoted Group stays alive as long as it is referenced.
  ''' </summary>
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Overrides Function InitializeLifetimeService() As [Object]
    Return Nothing
  End Function
#Region " Db member functions "
  ' Database connection open / close.
  Friend Function DbGetConnection() As IDbConnection
    ' Reopens lazily, using the stored connection string, after CloseDbConnection has cleared the
    ' field.
    If Me.mDbConnection Is Nothing Then
      Me.mDbConnection = New OleDbConnection(Me.mDbConnectionString)
      Me.mDbConnection.Open()
    End If
    Return Me.mDbConnection
  End Function
  Private Sub CloseDbConnection()
    ' Close errors are ignored, and the field is cleared either way so the next query starts on a
    ' new connection.
    Try
      Me.mDbConnection.Close()
    Catch ex As Exception
    End Try
    Me.mDbConnection = Nothing
  End Sub
  ' Database query execute and retrieve functions.
  Friend Function DbGetReader(ByVal query As String) As IDataReader
    ' Retry pattern shared by all Db query methods. On a failure with mDbRetrying True, the
    ' connection is dropped, the flag is cleared and the same query runs once more on a fresh
    ' connection. If that second attempt fails, the flag is False, so the error is rethrown.
    ' Finally then restores the flag for the next call.
    Try
      Dim command As IDbCommand = DbGetConnection.CreateCommand
      command.CommandText = TraceQueryString(query)
      ' The reader is returned on the shared connection, which stays open after this call.
      Return command.ExecuteReader()
    Catch ex As Exception
      If Me.mDbRetrying Then
        CloseDbConnection()
        Me.mDbRetrying = False
        Return DbGetReader(query)
      Else
        Throw
      End If
    Finally
      Me.mDbRetrying = True
    End Try
  End Function
  Friend Function DbExecute(ByVal query As String) As Integer
    Try
      Dim command As IDbCommand = DbGetConnection.CreateCommand
      command.CommandText = TraceQueryString(query)
      Return command.ExecuteNonQuery()
    Catch ex As Exception
      If Me.mDbRetrying Then
        CloseDbConnection()
        Me.mDbRetrying = False
        Return DbExecute(query)
      Else
        Throw
      End If
    Finally
      Me.mDbRetrying = True
    End Try
  End Function

  ' The DbExecuteAndGetId method returns the Id of the record inserted by the query. 
  '               This requires that the project template database have an "Id" auto-number for each table.
  Friend Function DbExecuteAndGetId(ByVal query As String) As Integer
    Try
      Dim command As IDbCommand = DbGetConnection.CreateCommand
      command.CommandText = TraceQueryString(query)
      command.ExecuteNonQuery()
      ' Run on the same command, and so the same connection, straight after the insert, so it
      ' reads the auto-number that insert generated. On a retry both statements run again.
      command.CommandText = TraceQueryString("SELECT @@IDENTITY")
      Return CInt(command.ExecuteScalar())
    Catch ex As Exception
      If Me.mDbRetrying Then
        CloseDbConnection()
        Me.mDbRetrying = False
        Return DbExecuteAndGetId(query)
      Else
        Throw
      End If
    Finally
      Me.mDbRetrying = True
    End Try
  End Function

  Friend Function DbGetValue(ByVal query As String) As Object
    Try
      Dim command As IDbCommand = DbGetConnection.CreateCommand
      command.CommandText = TraceQueryString(query)
      Return command.ExecuteScalar()
    Catch ex As Exception
      If Me.mDbRetrying Then
        CloseDbConnection()
        Me.mDbRetrying = False
        Return DbGetValue(query)
      Else
        Throw
      End If
    Finally
      Me.mDbRetrying = True
    End Try
  End Function

  ' Get a value as a specific type.
  Friend Function DbGetValue(Of T)(ByVal query As String, ByVal defaultValue As T) As T
    ' No conversion is done. For example, a value returned as Integer with T = Long gives
    ' defaultValue. DBNull and Nothing also give defaultValue.
    Dim value As Object = DbGetValue(query)
    If TypeOf value Is T Then
      Return DirectCast(value, T)
    Else
      Return defaultValue
    End If
  End Function

  ' Get a value as a specific type.
  Friend Function DbGetValue(Of T As Class)(ByVal query As String, ByVal defaultValue As T, ByVal allowNull As Boolean) As T
    ' With allowNull True, a DBNull result becomes Nothing. A query that returns no row (Nothing)
    ' still gives defaultValue.
    Dim value As Object = DbGetValue(query)
    If TypeOf value Is T Then
      Return DirectCast(value, T)
    ElseIf (allowNull AndAlso (value Is DBNull.Value)) Then
      Return Nothing
    Else
      Return defaultValue
    End If
  End Function
  ''' <summary>
  ''' The table name is bracketed, but condition is added as raw SQL after WHERE, so any literals in
  ''' it need the quoting DbBuildQuery applies. A condition of Nothing counts every row.
  ''' </summary>
  Friend Function DbGetCount(ByVal tableName As String, ByVal condition As String) As Integer
    Try
      Dim command As IDbCommand = DbGetConnection.CreateCommand
      If (condition Is Nothing) Then
        command.CommandText = TraceQueryString("SELECT COUNT(*) FROM [" + tableName + "]")
      Else
        command.CommandText = TraceQueryString("SELECT COUNT(*) FROM [" + tableName + "] WHERE " + condition)
      End If
      Return CInt(command.ExecuteScalar)
    Catch ex As Exception
      If mDbRetrying Then
        CloseDbConnection()
        mDbRetrying = False
        Return DbGetCount(tableName, condition)
      Else
        Throw
      End If
    Finally
      mDbRetrying = True
    End Try
  End Function
  Friend Function DbGetMax(ByVal tableName As String, ByVal columnName As String, ByVal condition As String) As Integer
    Try
      Dim command As IDbCommand = DbGetConnection.CreateCommand
      If (condition Is Nothing) Then
        command.CommandText = TraceQueryString("SELECT MAX(" + columnName + ") FROM [" + tableName + "]")
      Else
        command.CommandText = TraceQueryString("SELECT MAX(" + columnName + ") FROM [" + tableName + "] WHERE " + condition)
      End If
      Dim value As Object = command.ExecuteScalar()
      ' MAX over no matching rows returns DBNull, reported as 0, so 0 also means "no rows". CInt
      ' rounds a fractional maximum to an integer.
      If value Is DBNull.Value Then
        Return 0
      Else
        Return CInt(value)
      End If
    Catch ex As Exception
      If mDbRetrying Then
        CloseDbConnection()
        mDbRetrying = False
        Return DbGetMax(tableName, columnName, condition)
      Else
        Throw
      End If
    Finally
      mDbRetrying = True
    End Try
  End Function
  Friend Function DbGetMin(ByVal tableName As String, ByVal columnName As String, ByVal condition As String) As Integer
    Try
      Dim command As IDbCommand = DbGetConnection.CreateCommand
      If (condition Is Nothing) Then
        command.CommandText = TraceQueryString("SELECT MIN(" + columnName + ") FROM [" + tableName + "]")
      Else
        command.CommandText = TraceQueryString("SELECT MIN(" + columnName + ") FROM [" + tableName + "] WHERE " + condition)
      End If
      Dim value As Object = command.ExecuteScalar()
      ' MIN over no matching rows returns DBNull, reported as 0.
      If value Is DBNull.Value Then
        Return 0
      Else
        Return CInt(value)
      End If
    Catch ex As Exception
      If mDbRetrying Then
        CloseDbConnection()
        mDbRetrying = False
        Return DbGetMin(tableName, columnName, condition)
      Else
        Throw
      End If
    Finally
      mDbRetrying = True
    End Try
  End Function
  Friend Function DbGetId() As Integer
    Try
      Dim command As IDbCommand = DbGetConnection.CreateCommand
      command.CommandText = TraceQueryString("SELECT @@IDENTITY")
      Dim value As Object = command.ExecuteScalar()
      ' DBNull is reported as 0.
      If value Is DBNull.Value Then
        Return 0
      Else
        Return CInt(value)
      End If
    Catch ex As Exception
      If mDbRetrying Then
        CloseDbConnection()
        mDbRetrying = False
        Return DbGetId()
      Else
        Throw
      End If
    Finally
      mDbRetrying = True
    End Try
  End Function
  ''' <summary>
  ''' Specifies the format strings for database query parameters; i.e. "{0}"
  ''' </summary>
  ''' <remarks>Do not include braces in the session names.</remarks>
  Friend Shared Function DbBuildQuery(ByVal query As String, ByVal ParamArray parameters() As Object) As String
    ' With no parameters this is an empty array, and the query is formatted unchanged.
    Dim parameterStrings(parameters.Length - 1) As String
    For p As Integer = 0 To parameters.Length - 1
      Dim value As Object = parameters(p)
      If value Is Nothing Then
        parameterStrings(p) = "NULL"
      ElseIf TypeOf value Is String Then
        parameterStrings(p) = "'" + DirectCast(value, String).Replace("'", "''") + "'"
      ElseIf TypeOf value Is Boolean Then
        If DirectCast(value, Boolean) Then
          parameterStrings(p) = "1"
        Else
          parameterStrings(p) = "0"
        End If
      ElseIf TypeOf value Is Long Then
        parameterStrings(p) = DirectCast(value, Long).ToString(CultureInfo.InvariantCulture)
      ElseIf TypeOf value Is Integer Then
        parameterStrings(p) = DirectCast(value, Integer).ToString(CultureInfo.InvariantCulture)
      ElseIf TypeOf value Is Short Then
        parameterStrings(p) = DirectCast(value, Short).ToString(CultureInfo.InvariantCulture)
      ElseIf TypeOf value Is Double Then
        parameterStrings(p) = DirectCast(value, Double).ToString(CultureInfo.InvariantCulture)
      ElseIf TypeOf value Is Byte Then
        parameterStrings(p) = DirectCast(value, Byte).ToString(CultureInfo.InvariantCulture)
      ElseIf TypeOf value Is Date Then
        parameterStrings(p) = DirectCast(value, Date).ToOADate.ToString(CultureInfo.InvariantCulture)
      Else
        Throw New FormatException()
      End If
    Next
    Return String.Format(query, parameterStrings)
  End Function

  ' Db tracing methods.
  Private Shared Function BuildOleDbConnectionString(ByVal fileName As String) As String
    Dim path As String = DataTypeUtility.SafeCast(Of String)(fileName, String.Empty)
    path = EscapeConnectionStringProperty(path)
    Return TraceConnectionString(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", _
      path))
  End Function

  ' Doubles up double quotes and adds double quotes to the
  ' start and end of a connection string property value if
  ' it contains semicolon(s) or double quote(s); otherwise
  ' returns the original value.
  Private Shared Function EscapeConnectionStringProperty(ByVal propertyValue As String) As String
    ' Chr(34) is the double quote and Chr(59) the semicolon. For example, C:\a;b.mdb becomes
    ' "C:\a;b.mdb", and a"b becomes "a""b". propertyValue must not be Nothing, or Contains throws.
    If (propertyValue.Contains(Chr(34)) OrElse propertyValue.Contains(Chr(59))) Then
      Return ((Chr(34) + propertyValue.Replace(Chr(34), (Chr(34) + Chr(34))) + Chr(34)))
    Else
      Return propertyValue
    End If
  End Function

  ' Db query traceing.
  <MethodImpl(MethodImplOptions.NoInlining)> _
  Private Shared Function TraceConnectionString(ByVal connectionString As String) As String
    If (Group.sTraceDbConnectionString.Enabled) Then
      ' Skipping one frame makes frame 0 the method that built the connection string.
      Dim stackTrace As StackTrace = New StackTrace(1, True)
      Trace.WriteLine("Connection String Trace:")
      Trace.Indent()
      Trace.WriteLine(("Connection String: " + connectionString))
      TraceStackTrace(stackTrace)
      Trace.Unindent()
    End If
    Return connectionString
  End Function
  ''' <summary>
  ''' NoInlining keeps this frame so StackTrace(1) skips exactly this method.
  ''' </summary>
  <MethodImpl(MethodImplOptions.NoInlining)> _
  Private Shared Function TraceQueryString(ByVal queryString As String) As String
    If (Group.sTraceDbQueryString.Enabled) Then
      ' Frame 0 is the Db method that ran the query, such as DbGetReader.
      Dim stackTrace As StackTrace = New StackTrace(1, True)
      Trace.WriteLine("Query String Trace:")
      Trace.Indent()
      Trace.WriteLine(("Query String: " + queryString))
      TraceStackTrace(stackTrace)
      Trace.Unindent()
    End If
    Return queryString
  End Function
  ''' <summary>
  ''' NoInlining for the same reason as the two trace functions above.
  ''' </summary>
  <MethodImpl(MethodImplOptions.NoInlining)> _
  Private Shared Sub TraceStackTrace(ByVal stackTrace As StackTrace)
    Dim numStackFrames As Integer
    If (Group.sTraceDbFullStack.Enabled) Then
      ' The loop bound is inclusive: the default of 2 prints three frames (0, 1 and 2), while
      ' FrameCount - 1 prints them all.
      numStackFrames = (stackTrace.FrameCount - 1)
    Else
      numStackFrames = 2
    End If
    For i As Integer = 0 To numStackFrames
      Dim stackFrame As StackFrame = stackTrace.GetFrame(i)
      Dim method As MethodBase = stackFrame.GetMethod
      Dim fileName As String = stackFrame.GetFileName
      Dim fileLine As Integer = stackFrame.GetFileLineNumber
      Dim fileColumn As Integer = stackFrame.GetFileColumnNumber
      Trace.WriteLine(("Method: " + (method.DeclaringType.FullName + ("." + method.Name))))
      ' The file name is Nothing when no debug symbols are available, so file, line and column are
      ' printed only when it is known.
      If (fileName IsNot Nothing) Then
        Trace.WriteLine(("File Name: " + fileName))
        If (fileLine >= 0) Then
          Trace.WriteLine(("File Line: " & fileLine))
        End If
        If (fileColumn >= 0) Then
          Trace.WriteLine(("File Column: " & fileColumn))
        End If
      End If
      Trace.WriteLine("--")
    Next
  End Sub
#End Region

End Class
