' Reads and maintains the input dimensions recorded for one assembly in tab_PartParams, where the
' assembly is identified by component name. It also produces dimension values for a clone, with
' each parameter address renamed for that clone. DriveDimensions keeps the Group connection and
' component name passed to its constructor. Its rows become DriveDimension objects that hold a
' pretty name, a parameter address and, for clone values, a current value, all kept in a
' DriveDimensionCollection. Add, UpdateAddress, UpdateName and Delete write directly to the
' database and never touch the cached collection, so Dimensions(True) is read again to see their
' effect.
Imports MelbeVik.Helpers.Data

Namespace PartInformation

    ''' <summary>
    ''' DriveDimensions Class
    ''' </summary>
    ''' <remarks>
    ''' Exposes the Feature Dimensions within an Assembly.
    ''' </remarks>
    Public Class DriveDimensions
        Inherits MarshalByRefObject

        ''' <summary>
        ''' SQL used to get all Dimension values for a specific clone
        ''' </summary>
        Private Const SQL_GET_CLONE_DIMENSIONS As String = "SELECT * FROM [CloneListParameters] WHERE [CloneListID] = {0} AND [Type] = 'Input'"

        ''' <summary>
        ''' Component name that filters tab_PartParams and OutputData, and the text that
        ''' GetDimensionValues replaces inside parameter addresses.
        ''' </summary>
        Private MyAssemblyName As String
        ''' <summary>
        ''' Copied into both file-name columns of inserted rows. The constructor does not set it, so
        ''' AssemblyFileName is assigned before any call that may insert.
        ''' </summary>
        Private MyAssemblyFileName As String
        Private MyDatabase As Group

        Friend Sub New(ByVal AssemblyName As String, ByVal database As Group)

            MyAssemblyName = AssemblyName
            MyDatabase = database

        End Sub

        Friend Property AssemblyName() As String
            Get
                Return MyAssemblyName
            End Get
            Set(ByVal Value As String)
                MyAssemblyName = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or Sets the File Name of the Assembly.
        ''' </summary>
        ''' <returns>String</returns>
        Friend Property AssemblyFileName() As String
            Get
                Return MyAssemblyFileName
            End Get
            Set(ByVal Value As String)
                MyAssemblyFileName = Value
            End Set
        End Property

        ''' <summary>
        ''' Cache returned by Dimensions; it stays Nothing until that property is first read.
        ''' </summary>
        Private mDimensions As DriveDimensionCollection

        ''' <summary>
        ''' Refresh True reloads from tab_PartParams and replaces the cache. A first read with False
        ''' stores and returns an empty collection, which later False reads keep returning until a
        ''' True read.
        ''' </summary>
        Default Public ReadOnly Property Dimensions(ByVal Refresh As Boolean) As DriveDimensionCollection

            Get

                If Refresh Then
                    mDimensions = GetDimensions()
                End If

                If mDimensions Is Nothing Then
                    mDimensions = New DriveDimensionCollection()
                End If

                Return mDimensions

            End Get

        End Property

        Private Function GetDimensions() As DriveDimensionCollection

            Dim ret As New DriveDimensionCollection()

            ' Both plain inputs and inputs with a bilateral tolerance are loaded. Only PrettyName
            ' and Parameter are read, so CurrentValue stays unset here.
            Dim sql As String = "SELECT * FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND ([ParameterType] = 'Input' OR [ParameterType] = 'Input With Bilateral Tolerance')"

            Using dr As IDataReader = MyDatabase.DbGetReader(sql)
                Do While dr.Read()
                    Dim dimension As New DriveDimension()
                    dimension.PrettyName = DStr(dr("PrettyName"))
                    dimension.ParameterName = DStr(dr("Parameter"))
                    ret.Add(dimension)
                Loop
            End Using

            Return ret

        End Function

        ''' <summary>
        ''' Reads a clone list's Input rows from CloneListParameters and rewrites the component part
        ''' of each parameter address for the clone named by CloneValue. CloneValue must be
        ''' non-empty, since its first character is read.
        ''' </summary>
        Public Function GetDimensionValues(ByVal CloneValue As String, ByVal CloneListID As Integer) As DriveDimensionCollection

            Dim ret As New DriveDimensionCollection
            Dim ParamName As String

            Dim sql As String = Group.DbBuildQuery(SQL_GET_CLONE_DIMENSIONS, CloneListID)

            Using CloneLists As IDataReader = MyDatabase.DbGetReader(sql)

                Do While CloneLists.Read
                    Dim dimension As New DriveDimension()

                    dimension.PrettyName = DStr(CloneLists("PrettyName"))

                    ParamName = DStr(CloneLists("Parameter"))

                    Dim ParamNameBase As String
                    Dim ParamNameComp As String

                    ' The address splits at its last '@', so 'D1@Sketch1@Bracket' gives the base
                    ' 'D1@Sketch1' and the component part '@Bracket'. Every stored address must
                    ' contain '@', because otherwise LastIndexOf returns -1 and Substring throws.
                    ParamNameBase = ParamName.Substring(0, ParamName.LastIndexOf("@"c))
                    ParamNameComp = ParamName.Substring(ParamName.LastIndexOf("@"c))

                    Dim NewParamNameComp As String

                    ' Take the component name Bracket as an example. CloneValue 'A' gives
                    ' '@Bracket A'. '*A*' strips both asterisks and gives '@A Bracket'. '*A'
                    ' strips the leading asterisk and replaces the name outright, giving '@A'.
                    ' Replace changes every occurrence of the name in the component part only, so
                    ' the base part is never altered.
                    If CloneValue(0) = "*" Then
                        If CloneValue.Substring(CloneValue.Length - 1, 1) = "*" Then
                            NewParamNameComp = ParamNameComp.Replace(MyAssemblyName, (CloneValue.Substring(1, CloneValue.Length - 2) & " " & MyAssemblyName))
                        Else
                            NewParamNameComp = ParamNameComp.Replace(MyAssemblyName, (CloneValue.Substring(1, CloneValue.Length - 1)))
                        End If
                    Else
                        NewParamNameComp = ParamNameComp.Replace(MyAssemblyName, (MyAssemblyName & " " & CloneValue))
                    End If

                    Dim NewParamName As String = ParamNameBase & NewParamNameComp

                    dimension.ParameterName = NewParamName
                    ' CurrentValue is taken unchanged from the clone list's stored Value.
                    dimension.CurrentValue = DStr(CloneLists("Value"))
                    ret.Add(dimension)
                Loop

            End Using

            Return ret

        End Function

#Region " Dimension management functions "

        ''' <summary>
        ''' Add a Dimension to the PartParams.
        ''' </summary>
        ''' <param name="NewDimension">Instance of the Dimension to add.</param>
        ''' <returns>True on success, False if the Dimension already exists.</returns>
        Public Function Add(ByVal NewDimension As DriveDimension) As Boolean

            Dim PName As String = NewDimension.PrettyName
            Dim ParamName As String = NewDimension.ParameterName

            ' Existence is judged by component and PrettyName across every ParameterType. An
            ' existing name makes Add return False and write nothing.
            If MyDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [PrettyName] = '" & DatabaseUtil.SqlSafe(PName) & "'", 0) < 1 Then
                ' New rows are always typed 'Input', never 'Input With Bilateral Tolerance'.
                Dim sql As String = "INSERT INTO [tab_PartParams] ([AssemblyFileName], [ComponentName], [Parameter], [Prettyname], [ComponentFileName], [ParameterType]) VALUES ('" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "', '" & DatabaseUtil.SqlSafe(ParamName) & "', '" & DatabaseUtil.SqlSafe(PName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', 'Input')"
                MyDatabase.DbExecute(sql)
            Else
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' Update the address of a Feature Dimension.
        ''' </summary>
        ''' <param name="UpdateDimension">Instance of the Feature Dimension to update.</param>
        ''' <returns>True; the Feature Dimension is added if there was none with the prettyname,
        ''' otherwise its address is updated.</returns>
        Public Function UpdateAddress(ByVal UpdateDimension As DriveDimension) As Boolean

            Dim PName As String = UpdateDimension.PrettyName
            Dim ParamName As String = UpdateDimension.ParameterName

            Dim sql As String

            ' Insert-or-update keyed on PrettyName. A missing name is inserted as a new Input row,
            ' while an existing one has only its Parameter address replaced, on every row that
            ' matches.
            If MyDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [PrettyName] = '" & DatabaseUtil.SqlSafe(PName) & "'", 0) < 1 Then
                sql = "INSERT INTO [tab_PartParams] ([AssemblyFileName], [ComponentName], [Parameter], [Prettyname], [ComponentFileName], [ParameterType]) VALUES ('" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "', '" & DatabaseUtil.SqlSafe(ParamName) & "', '" & DatabaseUtil.SqlSafe(PName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', 'Input')"
                MyDatabase.DbExecute(sql)
            Else
                sql = "UPDATE [tab_PartParams] SET [Parameter] = '" & DatabaseUtil.SqlSafe(ParamName) & "' WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [PrettyName] = '" & DatabaseUtil.SqlSafe(PName) & "'"
                MyDatabase.DbExecute(sql)
            End If

            Return True

        End Function

        ''' <summary>
        ''' Update the Pretty Name of a Feature Dimension.
        ''' </summary>
        ''' <param name="UpdateDimension">Instance of the Feature Dimension to update.</param>
        ''' <returns>True; the Feature Dimension is added if there was none with the parameter,
        ''' otherwise its Pretty Name is changed.</returns>
        Public Function UpdateName(ByVal UpdateDimension As DriveDimension) As Boolean

            Dim PName As String = UpdateDimension.PrettyName
            Dim ParamName As String = UpdateDimension.ParameterName

            Dim sql As String
            ' Insert-or-update keyed on the Parameter address instead. A missing address gets a
            ' new Input row; otherwise the PrettyName of each row with that address is
            ' overwritten. Both branches only build sql, and the single DbExecute below runs
            ' whichever was chosen.
            If MyDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [Parameter] = '" & DatabaseUtil.SqlSafe(ParamName) & "'", 0) < 1 Then
                sql = "INSERT INTO [tab_PartParams] ([AssemblyFileName], [ComponentName], [Parameter], [Prettyname], [ComponentFileName], [ParameterType]) VALUES ('" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "', '" & DatabaseUtil.SqlSafe(ParamName) & "', '" & DatabaseUtil.SqlSafe(PName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', 'Input')"
            Else
                sql = "UPDATE [tab_PartParams] SET [PrettyName] = '" & DatabaseUtil.SqlSafe(PName) & "' WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [Parameter] = '" & DatabaseUtil.SqlSafe(ParamName) & "'"
            End If
            MyDatabase.DbExecute(sql)


            Return True

        End Function

        ''' <summary>
        ''' Remove a Feature Dimension from the Assembly
        ''' </summary>
        ''' <param name="Dimension">Instance of the Feature Dimension to remove.</param>
        ''' <returns>True on success, False on failure.</returns>
        Public Function Delete(ByVal Dimension As DriveDimension) As Boolean

            ' Both Delete overloads end in DeleteDimension, so deleting by object uses only its
            ' PrettyName.
            Return DeleteDimension(Dimension.PrettyName)

        End Function

        ''' <summary>
        ''' Remove a Feature Dimension from the Assembly
        ''' </summary>
        ''' <param name="DimensionName">Pretty Name of the Feature Dimension to remove.</param>
        ''' <returns>True on success, False on failure.</returns>
        Public Function Delete(ByVal DimensionName As String) As Boolean

            Return DeleteDimension(DimensionName)

        End Function

        Private Function DeleteDimension(ByVal DimensionName As String) As Boolean

            ' There is no ParameterType filter, so a custom property with the same pretty name is
            ' removed too. OutputData rows whose FieldName is that name are removed with it. The
            ' result is True even when nothing matched.
            MyDatabase.DbExecute("DELETE FROM tab_PartParams WHERE PrettyName='" & DatabaseUtil.SqlSafe(DimensionName) & "' AND ComponentName = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")
            MyDatabase.DbExecute("DELETE FROM OutputData WHERE FieldName='" & DatabaseUtil.SqlSafe(DimensionName) & "' AND AssemblyName = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")

            Return True

        End Function

#End Region

        ''' <summary>
        ''' A Nothing lease keeps this remotable instance alive for its proxies with no expiry.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Represents a Dimension.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DriveDimension
        Inherits MarshalByRefObject

        Private mPrettyName As String
        Private mCurrentValue As String
        Private mParameterName As String

        ''' <summary>
        ''' Create a clone of this object.
        ''' </summary>
        ''' <returns>The new cloned object</returns>
        Public Function Clone() As DriveDimension

            ' The copy gets the same three field values, and later setting a property on either
            ' object does not change the other.
            Return New DriveDimension With {
                .mPrettyName = Me.mPrettyName,
                .mCurrentValue = Me.mCurrentValue,
                .mParameterName = Me.mParameterName
            }

        End Function

        Public Property PrettyName() As String
            Get
                Return Me.mPrettyName
            End Get
            Set(ByVal Value As String)
                Me.mPrettyName = Value
            End Set
        End Property

        Public Property CurrentValue() As String
            Get
                Return Me.mCurrentValue
            End Get
            Set(ByVal Value As String)
                Me.mCurrentValue = Value
            End Set
        End Property

        Public Property ParameterName() As String
            Get
                Return Me.mParameterName
            End Get
            Set(ByVal Value As String)
                Me.mParameterName = Value
            End Set
        End Property

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Collection to hold Dimension objects.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class DriveDimensionCollection
        Inherits System.Collections.ReadOnlyCollectionBase

        Public Function Add(ByVal DriveDimension As DriveDimension) As Integer

            Return Me.InnerList.Add(DriveDimension)

        End Function

        Public Sub Remove(ByVal DriveDimension As DriveDimension)

            ' Removes only the first item whose PrettyName matches, and a missing name changes
            ' nothing. Exit Sub is needed because the loop bound is fixed at the start, so
            ' continuing after RemoveAt would index past the shortened list.
            For i As Integer = 0 To Me.InnerList.Count - 1

                If DriveDimension.PrettyName = CType(Me.InnerList(i), DriveDimension).PrettyName Then

                    Me.InnerList.RemoveAt(i)
                    Exit Sub

                End If

            Next

        End Sub

        ''' <summary>
        ''' Same first-match removal, keyed by a pretty name instead of an object.
        ''' </summary>
        Public Sub Remove(ByVal DimensionName As String)

            For i As Integer = 0 To Me.InnerList.Count - 1

                If DimensionName = CType(Me.InnerList(i), DriveDimension).PrettyName Then

                    Me.InnerList.RemoveAt(i)
                    Exit Sub

                End If

            Next

        End Sub

        ''' <summary>
        ''' Linear search that returns the first item with this PrettyName, or Nothing when none
        ''' matches, so callers check for Nothing before use.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal DimensionName As String) As DriveDimension

            Get

                For i As Integer = 0 To Me.InnerList.Count - 1

                    If DimensionName = CType(Me.InnerList.Item(i), DriveDimension).PrettyName Then

                        Return CType(Me.InnerList.Item(i), DriveDimension)

                    End If

                Next

                Return Nothing

            End Get
        End Property

        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As DriveDimension

            Get

                ' An index outside 0 to Count - 1 makes the ArrayList throw
                ' ArgumentOutOfRangeException.
                Return CType(Me.InnerList(index), DriveDimension)

            End Get

        End Property

    End Class

End Namespace
