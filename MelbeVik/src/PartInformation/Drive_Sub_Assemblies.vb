' Loads the child sub-assemblies of one drive assembly from the database and exposes them as
' remotable objects. DriveSubAssemblies keeps an assembly name and the engine's Group. Its default
' property builds a DriveSubAssemblyCollection on first use by reading child names from
' ParentChild and resolving each one through Group.GetDrivePart, then caches the list.
' GetDrivePartsValues instead builds items from a clone list's parameter rows and fills in file
' and configuration names with one lookup per item. DriveSubAssembly holds values and can copy
' itself, and the collection only appends and indexes.
Imports System.ComponentModel
Imports MelbeVik.Helpers.Data.DatabaseUtil

Namespace PartInformation
	''' <summary>
	''' A collection of DriveSubAssembly
	''' </summary>
	Public Class DriveSubAssemblies

		Inherits MarshalByRefObject

		<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
		Public Overrides Function InitializeLifetimeService() As Object
			'Prevents this object from expiring
			Return Nothing
		End Function

		Private MyAssemblyName As String

		Friend Property AssemblyName() As String
			Get
				Return MyAssemblyName
			End Get
			Set(ByVal value As String)
				MyAssemblyName = value
			End Set
		End Property

		Private MyAssemblyFileName As String

		Friend Property AssemblyFileName() As String
			Get
				Return MyAssemblyFileName
			End Get
			Set(ByVal value As String)
				MyAssemblyFileName = value
			End Set
		End Property

		''' <summary>
		''' Set once from engine.Group in the constructor; every query in this class runs through
		''' it.
		''' </summary>
		Private MyDatabase As Group

		''' <summary>
		''' Constructor
		''' </summary>
		Friend Sub New(ByVal AssemblyName As String, ByVal engine As Engine)
			' The engine must not be Nothing, because its Group is read straight away.
			MyAssemblyName = AssemblyName
			mEngine = engine
			MyDatabase = engine.Group
		End Sub

		Private mSubAssemblies As DriveSubAssemblyCollection
		Private mEngine As Engine

		''' <summary>
		''' Gets all the child assemblies of a particular assembly
		''' </summary>
		Default Public ReadOnly Property SubAssemblies(ByVal OpenStyle As DrivePart.OpenStyle, ByVal Refresh As Boolean) As DriveSubAssemblyCollection
			Get
				' The cache ignores OpenStyle. After the first load, asking with a different style
				' returns the earlier list unless Refresh is True.
				If mSubAssemblies Is Nothing Or Refresh Then
					mSubAssemblies = GetDriveParts(OpenStyle)
				End If

				Return mSubAssemblies
			End Get
		End Property

		''' <summary>
		''' Gets a list of DriveSubAssemblies
		''' </summary>
		Private Function GetDriveParts(ByVal WhichStyle As DrivePart.OpenStyle, Optional ByVal OtherAssembly As String = "") As DriveSubAssemblyCollection
			Dim sqlText As String
			Dim DriveSubAssemblies As New DriveSubAssemblyCollection
			Dim AssemblyName As String

			' The default property never passes OtherAssembly, so that path always queries this
			' object's own name.
			If OtherAssembly = "" Then
				AssemblyName = MyAssemblyName
			Else
				AssemblyName = OtherAssembly
			End If

			' The name is passed through SqlSafe before it is placed inside the quoted literal.
			sqlText = "SELECT [Child] FROM [ParentChild] WHERE [Parent] = '" & SqlSafe(AssemblyName) & "'"

			Using dt As IDataReader = MyDatabase.DbGetReader(sqlText)
				With dt
					Do While .Read

						Dim DriveSubAssembly As New DriveSubAssembly
						DriveSubAssembly.AssemblyType = DStr(dt("Child"))
						' A child for which GetDrivePart returns Nothing is dropped. The count can
						' therefore be lower than the number of ParentChild rows, and every kept
						' item has a non-null DrivePart.
						DriveSubAssembly.DrivePart = MyDatabase.GetDrivePart(DriveSubAssembly.AssemblyType, WhichStyle, "")
						If DriveSubAssembly.DrivePart IsNot Nothing Then
							DriveSubAssemblies.Add(DriveSubAssembly)
						End If
					Loop
				End With
			End Using

			Return DriveSubAssemblies
		End Function

	
#Region " SQL Statements "

		''' <summary>
		''' {0} is filled with the clone list ID by Group.DbBuildQuery. Each row's Parameter column
		''' becomes the AssemblyType and its Value column becomes the Value.
		''' </summary>
		Private Const SQL_GET_CLONE_SUBASSEMBLIES As String = _
			"SELECT * FROM [CloneListParameters] WHERE [CloneListID] = {0} AND [Type] = 'SubAssembly'"

		Private Const SQL_GET_CLONE_SUBASSEMBLY_CONFIGURATION As String = _
			"SELECT [Configuration] FROM [CloneList] WHERE [CloneListID] = {0}"

#End Region

		Public Function GetDrivePartsValues(ByVal CloneListID As Integer) As DriveSubAssemblyCollection

			Dim DriveSubAssemblies As New DriveSubAssemblyCollection

			Using dt As IDataReader = MyDatabase.DbGetReader(Group.DbBuildQuery(SQL_GET_CLONE_SUBASSEMBLIES, CloneListID))
				With dt
					Do While .Read

						Dim DriveSubAssembly As New DriveSubAssembly
						DriveSubAssembly.AssemblyType = DStr(dt("Parameter"))
						DriveSubAssembly.Value = DStr(dt("Value"))

						DriveSubAssemblies.Add(DriveSubAssembly)
					Loop
				End With
			End Using

			' The lookups run after the reader has been disposed, and each item costs two more
			' queries. String.Empty is passed as the fallback when no value is found.
			For Each d As DriveSubAssembly In DriveSubAssemblies
				d.OriginalFileName = MyDatabase.DbGetValue(Of String)("SELECT [AssemblyFileName] FROM [AssemblyType] WHERE [AssemblyType] = '" & SqlSafe(d.AssemblyType) & "'", String.Empty)
				' This query depends only on CloneListID, so every item in the result gets the
				' same ConfigurationName.
				d.ConfigurationName = MyDatabase.DbGetValue(Of String)(Group.DbBuildQuery(SQL_GET_CLONE_SUBASSEMBLY_CONFIGURATION, CloneListID), String.Empty)
			Next

			Return DriveSubAssemblies
		End Function

	End Class

	''' <summary>
	''' A single sub assembly
	''' </summary>
	Public Class DriveSubAssembly

		Inherits MarshalByRefObject

		<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
		Public Overrides Function InitializeLifetimeService() As Object
			'Prevents this object from expiring
			Return Nothing
		End Function

		<Serializable()> Public Enum CloneTypes
			Original
			ExistingClone
			NewClone
			ExistingAlternative
			NewAlternative
			Drawing
		End Enum

		''' <summary>
		''' The string fields are copied across. Each non-null drive part is cloned rather than
		''' shared, so changing a part on the copy does not touch the original.
		''' </summary>
		Public Function Clone() As DriveSubAssembly

			Dim p As New DriveSubAssembly
			p.mParentName = mParentName
			p.mAssemblyType = mAssemblyType
			p.mValue = mValue
			p.mOriginalFileName = mOriginalFileName
			p.mConfigurationName = mConfigurationName
			p.mNewFileName = mNewFileName

			If mDrivePart IsNot Nothing Then
				p.mDrivePart = mDrivePart.Clone
			End If

			If mAdditionalDrivePart IsNot Nothing Then
				p.mAdditionalDrivePart = mAdditionalDrivePart.Clone
			End If

			p.mCloneType = mCloneType

			Return p

		End Function

		Private mCloneType As CloneTypes
		Public Property CloneType() As CloneTypes
			Get
				Return mCloneType
			End Get
			Set(ByVal value As CloneTypes)
				mCloneType = value
			End Set
		End Property

		Private mParentName As String
		Public Property ParentName() As String
			Get
				Return mParentName
			End Get
			Set(ByVal value As String)
				mParentName = value
			End Set
		End Property

		Private mAssemblyType As String
		Public Property AssemblyType() As String
			Get
				Return mAssemblyType
			End Get
			Set(ByVal value As String)
				mAssemblyType = value
			End Set
		End Property

		Private mValue As String
		Public Property Value() As String
			Get
				Return mValue
			End Get
			Set(ByVal value As String)
				mValue = value
			End Set
		End Property

		Private mOriginalFileName As String
		Public Property OriginalFileName() As String
			Get
				Return mOriginalFileName
			End Get
			Set(ByVal value As String)
				mOriginalFileName = value
			End Set
		End Property

		Private mConfigurationName As String
		Public Property ConfigurationName() As String
			Get
				Return mConfigurationName
			End Get
			Set(ByVal value As String)
				mConfigurationName = value
			End Set
		End Property

		Private mNewFileName As String
		Public Property NewFileName() As String
			Get
				Return mNewFileName
			End Get
			Set(ByVal value As String)
				mNewFileName = value
			End Set
		End Property

		''' <summary>
		''' Holds the resolved part for items built by GetDriveParts. It stays Nothing on items
		''' built by GetDrivePartsValues.
		''' </summary>
		Private mDrivePart As DrivePart
		Public Property DrivePart() As DrivePart
			Get
				Return mDrivePart
			End Get
			Set(ByVal value As DrivePart)
				mDrivePart = value
			End Set
		End Property

		Private mAdditionalDrivePart As DrivePart
		Public Property AdditionalDrivePart() As DrivePart
			Get
				Return mAdditionalDrivePart
			End Get
			Set(ByVal value As DrivePart)
				mAdditionalDrivePart = value
			End Set
		End Property

	End Class

	''' <summary>
	''' A collection of sub assemblies
	''' </summary>
	<Serializable()> Public Class DriveSubAssemblyCollection
		Inherits System.Collections.ReadOnlyCollectionBase

		''' <summary>
		''' Returns the index at which the item was stored. The collection offers no way to remove
		''' items, so entries only ever accumulate.
		''' </summary>
		Public Function Add(ByVal DriveSubAssembly As DriveSubAssembly) As Integer
			Return InnerList.Add(DriveSubAssembly)
		End Function

		Default Public ReadOnly Property Item(ByVal index As Integer) As DriveSubAssembly
			Get
				' An index outside 0 to Count - 1 makes the underlying list throw instead of
				' returning Nothing.
				Return CType(InnerList.Item(index), DriveSubAssembly)
			End Get
		End Property

	End Class

End Namespace
