' Loads a project's output rows from the OutputData table and evaluates each distinct formula once
' through the calculation engine. It then uses those results to configure a drive part and,
' recursively, its sub-assemblies: configuration, new file name, dimension, feature and custom
' property values, and drawing names. GetSpecificationValues must run first, because the
' SpecificationDataCollection it returns is what InitialiseXpressAssembly reads. Rows are matched
' by their Parent, Type, Assembly, Project and Field columns through Select and SelectResult.
Imports System.Collections
Imports System.Data.OleDb
Imports System.IO
Imports Titan.Rules
Imports MelbeVik.Helpers.Data
Imports MelbeVik.Helpers.Excel


Public Class Specification
    Inherits MarshalByRefObject
    ''' <summary>
    ''' Looks up the "File Name" row whose Assembly is CurrentProject and whose Project is
    ''' RootProject. A blank result means the part is not driven and Nothing is returned. Otherwise
    ''' it opens the drive part, uses the result as its ChangeSuffix and fills in the rest of the
    ''' part.
    ''' </summary>
    Public Function InitialiseXpressAssembly(ByVal engine As Engine, ByVal Data As SpecificationDataCollection, _
                                             ByVal CurrentProject As String, _
                                             Optional ByVal ParentProject As String = Nothing, _
                                             Optional ByVal RootProject As String = Nothing) As PartInformation.DrivePart

        If CurrentProject Is Nothing Then
            Throw New ArgumentNullException("CurrentProject")
        ElseIf CurrentProject.Trim() = String.Empty Then
            Throw New ArgumentOutOfRangeException("CurrentProject", "CurrentProject Must Not Be Empty")
        End If

        ' An empty string, unlike Nothing, makes Select match only rows whose Parent is blank, so
        ' a top-level call picks rows that have no parent.
        If ParentProject Is Nothing Then
            ParentProject = String.Empty
        End If

        ' On a top-level call the project being built is also the root that every lookup is
        ' filtered by.
        If RootProject Is Nothing Then
            RootProject = CurrentProject
        End If

        Dim DrivenPart As PartInformation.DrivePart

        Dim PartData As SpecificationDataCollection = Data.Select(ParentProject, "File Name", CurrentProject, RootProject, Nothing)
        If PartData.Count > 0 Then
            Dim FileNameData As SpecificationData = PartData(0)
            If FileNameData.Result.Trim() = "" Then
                DrivenPart = Nothing
                Return DrivenPart
            Else
                ' ChangeSuffix must be set before CreateCompleteObject, which derives the new file
                ' and dimension names from it.
                DrivenPart = engine.Group.GetDrivePart(CurrentProject, PartInformation.DrivePart.OpenStyle.All, "")
                DrivenPart.ChangeSuffix = FileNameData.Result
                Me.CreateCompleteObject(engine, Data, ParentProject, RootProject, CurrentProject, DrivenPart)
                Return DrivenPart
            End If
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GetSpecificationValues(ByVal engine As Engine, ByVal projectName As String, ByVal invalidFormulaString As String) As SpecificationDataCollection

        ' The project name is embedded in the SQL text, so it is passed through SqlSafe first.
        Dim ProjectString As String = "[Project] = '" + DatabaseUtil.SqlSafe(projectName) + "'"

        Dim SqlString As String = "SELECT * FROM [OutputData] WHERE " + ProjectString

        Dim calculationInformation As Hashtable = New Hashtable()

        Dim SpecData As SpecificationDataCollection = New SpecificationDataCollection
        Dim Data As IDataReader
        Data = engine.Group.DbGetReader(SqlString)

        Do While Data.Read()
            Dim Item As SpecificationData = SpecData.Add()
            Item.FullPath = DatabaseUtil.DStr(Data.Item("FullPath"))
            Item.Result = DatabaseUtil.DStr(Data.Item("Result"))
            Item.Parent = DatabaseUtil.DStr(Data.Item("Parent"))
            Item.Type = DatabaseUtil.DStr(Data.Item("Type"))
            Item.Assembly = DatabaseUtil.DStr(Data.Item("AssemblyName"))
            Item.Field = DatabaseUtil.DStr(Data.Item("FieldName"))
            Item.Project = DatabaseUtil.DStr(Data.Item("Project"))
            Item.Comment = DatabaseUtil.DStr(Data.Item("Comment"))
            ' Result is cleared after being read. Rows with a formula receive their computed value
            ' later, and rows without one keep "".
            Item.Result = ""
            ' Each '~' in the stored formula is turned back into a double quote before the text is
            ' used as a key or calculated.
            Item.Formula = DatabaseUtil.DStr(Data.Item("Formula")).Replace(Microsoft.VisualBasic.ChrW(126), Microsoft.VisualBasic.ChrW(34))
            If Item.Formula.Length > 0 AndAlso Item.Formula <> "" Then
                ' Rows are grouped by identical formula text, so a formula shared by several rows
                ' is calculated only once.
                If (calculationInformation.ContainsKey(Item.Formula)) Then
                    Dim formulaInfo As ArrayList = CType(calculationInformation(Item.Formula), ArrayList)
                    formulaInfo.Add(Item)
                Else
                    Dim formulaInfo As ArrayList = New ArrayList(New Object() {Item})
                    calculationInformation.Add(Item.Formula, formulaInfo)
                End If
            End If
        Loop

        ' The reader is closed before any formula is calculated.
        Data.Close()
        Data = Nothing

        'Now revisit any pending calculations
        GetSpecificationValuesInternal(engine, calculationInformation, invalidFormulaString)

        GetSpecificationValues = SpecData

    End Function

    ''' <summary>
    ''' Calculates a single formula on demand. Any exception is reported as the string "Error"
    ''' instead of being thrown.
    ''' </summary>
    Public Shared Function GetResultFromExcel(ByVal engine As Engine, ByVal OutputName As String, ByVal Formula As String, ByVal invalidFormulaString As String) As String
        Dim HasSubstitutions As Boolean
        Try
            Return engine.CalculationEngine.Calculate(Formula.Replace(Microsoft.VisualBasic.ChrW(126), Microsoft.VisualBasic.ChrW(34)), HasSubstitutions, invalidFormulaString)
        Catch e As Exception
            Return "Error"
        End Try
    End Function

    Private Sub CreateCompleteObject(ByVal engine As Engine, ByVal Data As SpecificationDataCollection, ByVal ParentProject As String, ByVal RootProject As String, _
                                     ByVal CurrentProject As String, ByVal DrivenPart As PartInformation.DrivePart)

        ' Builds the dotted path that child rows use as their Parent. For example, "" and "Frame"
        ' give "Frame", and "Frame" and "Leg" give "Frame.Leg".
        If ParentProject = String.Empty Then
            ParentProject = CurrentProject
        Else
            ParentProject = ParentProject & "." & CurrentProject
        End If

        Dim ModelConfiguration As String = String.Empty

        'First find out which configuration we are modelling
        For Each Item As SpecificationData In Data.Select(ParentProject, Nothing, Nothing, Nothing, Nothing)
            ' If several Configuration rows match, the last one wins. A result of "0" selects the
            ' empty configuration name.
            Select Case Item.Type
                Case "Configuration"
                    If Item.Result = "0" Then
                        DrivenPart.Configuration = ""
                    Else
                        DrivenPart.Configuration = Item.Result
                    End If
                Case "File Name", "Custom Property", "Dimension", "Feature"
                    'Do Nothing
            End Select
        Next

        Dim Ext As String = Path.GetExtension(DrivenPart.AssemblyFileName)

        ' For example, with AssemblyFileName C:\m\Base.asm and CurrentProject Leg: suffix "*"
        ' gives C:\m\Leg.asm, "*Big*" gives C:\m\Big Leg.asm, "*Custom" gives C:\m\Custom.asm, and
        ' "X1" (no leading star) gives C:\m\Leg X1.asm. Ext keeps its leading dot.
        If DrivenPart.ChangeSuffix.Length > 0 AndAlso DrivenPart.ChangeSuffix.Chars(0) = Microsoft.VisualBasic.ChrW(42) Then
            DrivenPart.NewFileName = Path.GetDirectoryName(DrivenPart.AssemblyFileName)
            If DrivenPart.ChangeSuffix.Length = 1 Then
                DrivenPart.NewFileName = Path.Combine(DrivenPart.NewFileName, CurrentProject) & Ext
            ElseIf DrivenPart.ChangeSuffix.Substring(DrivenPart.ChangeSuffix.Length - 1, 1) = "*" Then
                DrivenPart.NewFileName = Path.Combine(DrivenPart.NewFileName, DrivenPart.ChangeSuffix.Substring(1, DrivenPart.ChangeSuffix.Length - 2) & " " & CurrentProject)
                DrivenPart.NewFileName = DrivenPart.NewFileName & Ext
            Else
                DrivenPart.NewFileName = Path.Combine(DrivenPart.NewFileName, DrivenPart.ChangeSuffix.Substring(1))
                DrivenPart.NewFileName = DrivenPart.NewFileName & Ext
            End If
        Else
            DrivenPart.NewFileName = Path.GetDirectoryName(DrivenPart.AssemblyFileName)
            DrivenPart.NewFileName = Path.Combine(DrivenPart.NewFileName, CurrentProject & " " & DrivenPart.ChangeSuffix)
            DrivenPart.NewFileName = DrivenPart.NewFileName & Ext
        End If
        For Each Dim1 As PartInformation.DriveDimension In DrivenPart.Dimensions
            ' Values are keyed by the item's PrettyName in the Field column under the dotted
            ' parent path. A missing row makes SelectResult return Nothing.
            Dim1.CurrentValue = Data.SelectResult(ParentProject, Dim1.PrettyName, RootProject, "")
            ' Dimension references are renamed with the same suffix rules as the file, so they
            ' point at the renamed model.
            Dim1.ParameterName = GetNewDimensionName(Dim1.ParameterName, DrivenPart.ChangeSuffix, DrivenPart.AssemblyType)
        Next

        For Each Feature As PartInformation.DriveFeature In DrivenPart.Features
            Feature.CurrentValue = Data.SelectResult(ParentProject, Feature.PrettyName, RootProject, "")
        Next

        For Each CustomProp As PartInformation.DriveCustomProp In DrivenPart.CustomProps
            CustomProp.Value = Data.SelectResult(ParentProject, CustomProp.Name, RootProject, "")
        Next

        'Work Out all the new drawing names
        For Each DrawingData As PartInformation.DriveDrawing In DrivenPart.Drawings
            Dim DrawingName As String = Path.GetFileNameWithoutExtension(DrawingData.DrawingFileName)
            ' Drawing rows are matched on FullPath, which is formed as "<parent path>.<drawing
            ' file name without extension>".
            Dim NewDrawingName As String = Data.SelectResult(ParentProject, "Drawing Name", RootProject, ParentProject & "." & DrawingName)
            DrawingData.NewName = NewDrawingName
        Next

        'Update the sub assemblies
        For Each SubAssembly As PartInformation.DriveSubAssembly In DrivenPart.SubAssemblies
            ' Recursion: the sub-assembly's AssemblyType becomes CurrentProject and the dotted
            ' path becomes its parent, so each level lengthens the path. A sub-assembly that
            ' returns Nothing is left unchanged.
            Dim SubAssemblyPart As PartInformation.DrivePart = InitialiseXpressAssembly(engine, Data, SubAssembly.AssemblyType, ParentProject, RootProject)
            If SubAssemblyPart IsNot Nothing Then
                SubAssembly.Value = SubAssemblyPart.ChangeSuffix
                SubAssembly.DrivePart = SubAssemblyPart
                SubAssembly.NewFileName = SubAssemblyPart.NewFileName
                SubAssembly.OriginalFileName = SubAssemblyPart.AssemblyFileName
            End If
        Next

    End Sub

    ''' <summary>
    ''' Splits the name at its last '@' and applies the file-naming suffix rules to the model part
    ''' only. For example, "D1@Sketch1@Base" with model "Base": "X1" gives "D1@Sketch1@Base X1",
    ''' "*Big*" gives "D1@Sketch1@Big Base", and "*Custom" gives "D1@Sketch1@Custom". A name without
    ''' '@' makes Substring throw.
    ''' </summary>
    Private Function GetNewDimensionName(ByVal oldDimensionName As String, ByVal Changesuffix As String, ByVal modelName As String) As String
        Dim startString As String, ending As String

        If Changesuffix.Length < 1 Then
            Return oldDimensionName
        End If


        startString = oldDimensionName.Substring(0, oldDimensionName.LastIndexOf("@"c))
        ending = oldDimensionName.Substring(oldDimensionName.LastIndexOf("@"c))

        If Changesuffix(0) = "*" Then
            If Changesuffix.Length = 1 Then
                ' A lone "*" keeps the model name, so the reference is left as it is.
                Return oldDimensionName
            ElseIf Changesuffix.Substring(Changesuffix.Length - 1, 1) = "*" Then
                ending = ending.Replace(modelName, Changesuffix.Substring(1, Changesuffix.Length - 2) & " " & modelName)
            Else
                ending = ending.Replace(modelName, Changesuffix.Substring(1, Changesuffix.Length - 1))
            End If
        Else
            ending = ending.Replace(modelName, modelName & " " & Changesuffix)
        End If
        Return startString & ending
    End Function

    ''' <summary>
    ''' Calculates each distinct formula once and writes the result into every row that shares it.
    ''' </summary>
    Private Shared Sub GetSpecificationValuesInternal(ByVal engine As Engine, ByVal calculationInformation As Hashtable, ByVal invalidFormulaString As String)
        Dim formula As String
        Dim result As String = String.Empty
        Dim hasSubstitutions As Boolean

        Dim dictionaryItem As DictionaryEntry

        Dim enumerator As IDictionaryEnumerator

        enumerator = calculationInformation.GetEnumerator()

        While (enumerator.MoveNext())
            dictionaryItem = CType(enumerator.Current, DictionaryEntry)
            formula = CStr(dictionaryItem.Key)
            result = String.Empty
            Try
                ' A COMException marks every row of this formula with FormulaCalculationError, and
                ' those rows still receive the empty result below. Any other exception propagates
                ' to the caller.
                result = engine.CalculationEngine.Calculate(formula.Replace(Microsoft.VisualBasic.ChrW(126), Microsoft.VisualBasic.ChrW(34)), hasSubstitutions, invalidFormulaString)
            Catch comException As Runtime.InteropServices.COMException
                For Each specificationData As SpecificationData In CType(dictionaryItem.Value, ArrayList)
                    specificationData.FormulaCalculationError = True
                Next
            End Try
            For Each specificationData As SpecificationData In CType(dictionaryItem.Value, ArrayList)
                specificationData.Result = result
            Next
        End While
    End Sub

    ''' <summary>
    ''' Returning Nothing gives the remoted object an unlimited lease, so it is not collected while
    ''' clients still hold a proxy to it.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>
''' One row from OutputData. Result holds the calculated formula value rather than the stored column
''' value.
''' </summary>
Public Class SpecificationData
    Inherits MarshalByRefObject
    Public FullPath As String
    Public Formula As String
    Public FormulaCalculationError As Boolean
    Public Result As String
    Public Parent As String
    Public Type As String
    Public Assembly As String
    Public Field As String
    Public Project As String
    Public Comment As String

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

<Serializable()> _
Public Class SpecificationDataCollection
    Inherits ReadOnlyCollectionBase

    ''' <summary>
    ''' Only adjusts the capacity of the inner list; the items are unchanged.
    ''' </summary>
    Private Sub SetLength(ByVal Length As Integer)
        Me.InnerList.Capacity = Length
    End Sub

    Public Overloads Function Add() As SpecificationData
        Dim MyItem As New SpecificationData
        Me.InnerList.Add(MyItem)
        Return MyItem
    End Function

    Public Overloads Function Add(ByVal Item As SpecificationData) As Integer
        Return Me.InnerList.Add(Item)
    End Function

    Public Sub Remove(ByVal Index As Integer)
        Me.InnerList.RemoveAt(Index)
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As SpecificationData
        Get
            Return CType(Me.InnerList(Index), SpecificationData)
        End Get
    End Property

    ''' <summary>
    ''' Each argument filters one column: Nothing matches any value, a blank string matches only
    ''' blank or Nothing values, and anything else must equal the value ignoring case. The new
    ''' collection holds the same item objects, not copies.
    ''' </summary>
    Public Function [Select](Optional ByVal Parent As String = Nothing, _
                           Optional ByVal Type As String = Nothing, _
                           Optional ByVal Assembly As String = Nothing, _
                           Optional ByVal Project As String = Nothing, _
                           Optional ByVal Field As String = Nothing) As SpecificationDataCollection
        Dim NewCol As New SpecificationDataCollection
        Dim Item As SpecificationData

        ' Capacity is sized for the worst case before filtering and trimmed to the match count
        ' afterwards.
        NewCol.SetLength(Me.InnerList.Count)

        For Each Item In Me.InnerList
            If IsMatch(Parent, Item.Parent) AndAlso _
                IsMatch(Type, Item.Type) AndAlso _
                IsMatch(Assembly, Item.Assembly) AndAlso _
                IsMatch(Project, Item.Project) AndAlso _
                IsMatch(Field, Item.Field) Then
                NewCol.Add(Item)
            End If
        Next
        NewCol.SetLength(NewCol.Count)
        [Select] = NewCol
    End Function

    ''' <summary>
    ''' Returns the Result of the first row matching Parent, Field and Project exactly, and also
    ''' FullPath when one is given. Returns Nothing when no row matches.
    ''' </summary>
    Public Function SelectResult(ByVal Parent As String, _
                           ByVal Field As String, _
                           ByVal Project As String, _
                           Optional ByVal FullPath As String = "") As String

        For Each Item As SpecificationData In Me
            If FullPath <> "" Then
                If Item.Parent = Parent AndAlso Item.Field = Field AndAlso Item.Project = Project AndAlso Item.FullPath = FullPath Then
                    Return Item.Result
                End If
            Else
                If Item.Parent = Parent AndAlso Item.Field = Field AndAlso Item.Project = Project Then
                    Return Item.Result
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Like SelectResult, but matches on FullPath instead of Parent.
    ''' </summary>
    Public Function SelectDrawingResult(ByVal FullPath As String, _
                           ByVal Field As String, _
                           ByVal Project As String) As String
        Dim Item As SpecificationData
        For Each Item In Me
            If Item.FullPath = FullPath AndAlso Item.Field = Field AndAlso Item.Project = Project Then
                Return Item.Result
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function IsMatch(ByVal filterValue As String, ByVal checkValue As String) As Boolean
        If (filterValue Is Nothing) Then
            Return True
        Else
            If (filterValue.Trim().Length = 0) Then
                ' A blank filter treats Nothing and whitespace-only values as equal, so a row with
                ' no parent matches "".
                If (checkValue Is Nothing) Then
                    Return True
                Else
                    If (checkValue.Trim().Length = 0) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return filterValue.Equals(checkValue, StringComparison.OrdinalIgnoreCase)
            End If
        End If
    End Function
End Class
