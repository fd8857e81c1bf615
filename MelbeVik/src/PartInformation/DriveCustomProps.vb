' Reads and maintains the custom properties recorded for one assembly in tab_PartParams, where the
' assembly is identified by its component name, and reads the custom property values stored for a
' clone in CloneListParameters. DriveCustomProps keeps the Group connection and component name
' given to its constructor. The Custom-typed rows it loads become DriveCustomProp objects held in
' a DriveCustomPropCollection. Add and Delete write straight to the database and leave the cached
' collection as it was, so a caller reads CustomProperties(True) afterwards to see the change.
Imports MelbeVik.Helpers.Data

Namespace PartInformation

    ''' <summary>
    ''' DriveCustomProps Class
    ''' </summary>
    ''' <remarks>
    ''' Exposes the Custom Properties for an Assembly.
    ''' </remarks>
    Public Class DriveCustomProps
        Inherits MarshalByRefObject

        ''' <summary>
        ''' SQL used to get all Custom Property values for a specific clone
        ''' </summary>
        Private Const SQL_GET_CLONE_CUSTOMPROPS As String = "SELECT * FROM [CloneListParameters] WHERE [CloneListID] = {0} AND [Type] = 'Custom'"

        ''' <summary>
        ''' Component name that GetCustomProps, Add and Delete match against
        ''' tab_PartParams.ComponentName, and that Delete also matches against
        ''' OutputData.AssemblyName.
        ''' </summary>
        Private MyAssemblyName As String
        ''' <summary>
        ''' Written into both AssemblyFileName and ComponentFileName of rows inserted by Add. The
        ''' constructor leaves it unset, so it is assigned through AssemblyFileName before Add is
        ''' called.
        ''' </summary>
        Private MyAssemblyFileName As String
        Friend Property AssemblyName() As String
            Get
                Return MyAssemblyName
            End Get
            Set(ByVal Value As String)
                MyAssemblyName = Value
            End Set
        End Property
        Friend Property AssemblyFileName() As String
            Get
                Return MyAssemblyFileName
            End Get
            Set(ByVal Value As String)
                MyAssemblyFileName = Value
            End Set
        End Property

        Private MyDatabase As Group

        Friend Sub New(ByVal AssemblyName As String, ByVal database As Group)

            MyAssemblyName = AssemblyName
            MyDatabase = database

        End Sub

        ''' <summary>
        ''' Cache returned by CustomProperties; it stays Nothing until that property is first read.
        ''' </summary>
        Private mCustomProperties As DriveCustomPropCollection

        ''' <summary>
        ''' Refresh True reloads the list from tab_PartParams and replaces the cache, while False
        ''' returns the cache unchanged. A first read with False stores and returns an empty
        ''' collection, and later False reads keep returning it until a True read.
        ''' </summary>
        Default Public ReadOnly Property CustomProperties(ByVal Refresh As Boolean) As DriveCustomPropCollection
            Get
                If Refresh Then
                    mCustomProperties = GetCustomProps()
                End If
                If mCustomProperties Is Nothing Then
                    mCustomProperties = New DriveCustomPropCollection()
                End If
                Return mCustomProperties
            End Get
        End Property

        Private Function GetCustomProps() As DriveCustomPropCollection

            Dim ret As New DriveCustomPropCollection()

            ' Only PrettyName is read, so each returned property has a Name and no Value; values
            ' for a clone come from GetCustomPropValues.
            Dim sql As String = "SELECT [PrettyName] FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [ParameterType] = 'Custom'"
            Using dr As IDataReader = MyDatabase.DbGetReader(sql)
                Do While dr.Read()
                    Dim prop As New DriveCustomProp()
                    prop.Name = DStr(dr("PrettyName"))
                    ret.Add(prop)
                Loop
            End Using

            Return ret

        End Function

        ''' <summary>
        ''' Reads the Custom-typed rows of one clone list, taking Name from PrettyName and Value
        ''' from Value; an ID with no rows gives an empty collection. A new collection is built on
        ''' each call and is not cached.
        ''' </summary>
        Public Function GetCustomPropValues(ByVal CloneListID As Integer) As DriveCustomPropCollection

            Dim ret As New DriveCustomPropCollection

            Dim sql As String = Group.DbBuildQuery(SQL_GET_CLONE_CUSTOMPROPS, CloneListID)

            Using dr As IDataReader = MyDatabase.DbGetReader(sql)

                Do While dr.Read
                    Dim prop As New DriveCustomProp()

                    prop.Name = DStr(dr("PrettyName"))
                    prop.Value = DStr(dr("Value"))

                    ret.Add(prop)
                Loop

            End Using

            Return ret

        End Function

#Region " Custom Props management functions "

        Public Function Add(ByVal NewCustomProp As DriveCustomProp) As Boolean

            Dim PName As String = NewCustomProp.Name

            ' The existence check matches component and PrettyName whatever the ParameterType, so
            ' a dimension row with the same pretty name also makes Add return False without
            ' writing.
            If MyDatabase.DbGetValue(Of Integer)("SELECT COUNT(*) FROM [tab_PartParams] WHERE [ComponentName] = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "' AND [PrettyName] = '" & DatabaseUtil.SqlSafe(PName) & "'", 0) < 1 Then
                ' A custom property stores its name in both Parameter and PrettyName, and the
                ' assembly file name in both file-name columns.
                Dim sql As String = "INSERT INTO [tab_PartParams] ([AssemblyFileName], [ComponentName], [Parameter], [Prettyname], [ComponentFileName], [ParameterType]) VALUES ('" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "', '" & DatabaseUtil.SqlSafe(PName) & "', '" & DatabaseUtil.SqlSafe(PName) & "', '" & DatabaseUtil.SqlSafe(MyAssemblyFileName) & "', 'Custom')"
                MyDatabase.DbExecute(sql)
            Else
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' Remove a Custom Property from the Assembly
        ''' </summary>
        ''' <param name="CustomProp">Instance of the Custom Property to remove.</param>
        ''' <returns>True on success, False on failure.</returns>
        Public Function Delete(ByVal CustomProp As DriveCustomProp) As Boolean

            Dim PName As String = CustomProp.Name
            ' Rows are matched by PrettyName and component with no ParameterType filter, so any
            ' parameter of this assembly with the same name is removed as well. The next statement
            ' drops the OutputData rows whose FieldName is that name. True is returned whether or
            ' not any rows existed.
            MyDatabase.DbExecute("DELETE FROM tab_PartParams WHERE PrettyName='" & DatabaseUtil.SqlSafe(PName) & "' AND ComponentName = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")
            MyDatabase.DbExecute("DELETE FROM OutputData WHERE FieldName='" & DatabaseUtil.SqlSafe(PName) & "' AND AssemblyName = '" & DatabaseUtil.SqlSafe(MyAssemblyName) & "'")
            Return True

        End Function

#End Region

        ''' <summary>
        ''' A Nothing lease means .NET Remoting never expires this instance, so a remote proxy stays
        ''' usable however long it sits idle.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Represents a Custom Prop.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DriveCustomProp
        Inherits MarshalByRefObject

        Private mName As String
        Private mValue As String

        Private mAssemblyName As String

        ''' <summary>
        ''' Create a clone of this object.
        ''' </summary>
        ''' <returns>The new cloned object</returns>
        Public Function Clone() As DriveCustomProp

            ' The copy gets the same three field values, and later setting a property on either
            ' object does not change the other.
            Return New DriveCustomProp With {
                .mName = Me.mName,
                .mValue = Me.mValue,
                .mAssemblyName = Me.mAssemblyName
            }

        End Function

        ''' <summary>
        ''' Gets or Sets the Name of the Custom Property
        ''' </summary>
        ''' <returns>String</returns>
        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal Value As String)
                mName = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or Sets the Value of the Custom Property
        ''' </summary>
        ''' <returns>String</returns>
        Public Property Value() As String
            Get
                Return mValue
            End Get
            Set(ByVal Value As String)
                mValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the Name of the Assembly to which this Custom Property Value belongs.
        ''' </summary>
        ''' <returns>String</returns>
        Public Property AssemblyName() As String
            Get
                Return mAssemblyName
            End Get
            Set(ByVal Value As String)
                mAssemblyName = Value
            End Set
        End Property

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Collection to hold Custom Prop objects.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class DriveCustomPropCollection
        Inherits System.Collections.ReadOnlyCollectionBase

        ''' <summary>
        ''' Returns the ArrayList index where the item was placed; duplicates are accepted.
        ''' </summary>
        Public Function Add(ByVal DriveCustomProp As DriveCustomProp) As Integer

            Return Me.InnerList.Add(DriveCustomProp)

        End Function

        Public Sub Remove(ByVal DriveCustomProp As DriveCustomProp)

            ' Removes only the first item whose Name matches, and a missing name leaves the list
            ' unchanged. Exit Sub is needed because the loop bound is fixed when the loop starts,
            ' so continuing after RemoveAt would index past the shortened list.
            For i As Integer = 0 To Me.InnerList.Count - 1

                If DriveCustomProp.Name = CType(Me.InnerList(i), DriveCustomProp).Name Then

                    Me.InnerList.RemoveAt(i)
                    Exit Sub

                End If

            Next

        End Sub

        ''' <summary>
        ''' An index outside 0 to Count - 1 makes the underlying ArrayList throw
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As DriveCustomProp

            Get

                Return CType(Me.InnerList(index), DriveCustomProp)

            End Get

        End Property

    End Class

End Namespace
