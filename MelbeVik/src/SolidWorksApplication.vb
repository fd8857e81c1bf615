' Wraps one running SolidWorks instance to open, activate, close and quit documents, and keeps the
' current document both as a raw ModelDoc2 and as a SolidWorksModel wrapper. OpenFile(FileName)
' calls the ByRef overload, which picks a document type from the extension, opens the file
' silently and then activates it by writing SWModelDoc. The caller then maps the returned codes to
' FileOpenErrors and reads SWModelDoc, so the overload must run first. CurrentModelName is set
' only by a successful OpenFile(FileName), and the parameterless CloseFile and QuitModel use it.
' SolidWorksAssembly is a separate tree node describing an assembly hierarchy.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.IO

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class SolidWorksApplication
	Implements System.IDisposable

	''' <summary>
	''' Makes a second Dispose call do nothing.
	''' </summary>
	Private boolDispose As Boolean = False

	Private MyModelDoc As SolidWorksModel
	Private MySldWorks As SldWorks
	Private SWModelDoc As ModelDoc2
	''' <summary>
	''' Holds the title without its extension; CloseFile() clears it, but QuitModel() leaves it set.
	''' </summary>
	Private CurrentModelName As String        'save this for close part operations when model doc can be nothing

	Public Sub New(ByVal swApp As Object)
		' A swApp that is not a SldWorks object throws InvalidCastException here; passing Nothing
		' leaves IsSolidWorksValid False.
		MySldWorks = CType(swApp, SolidWorks.Interop.sldworks.SldWorks)
	End Sub

	Public Property SolidWorks() As SldWorks
		Get
			Return (MySldWorks)
		End Get
		Set(ByVal Value As SldWorks)
			MySldWorks = Value
		End Set
	End Property

	''' <summary>
	''' return true if solidworks is running
	''' </summary>
	Public ReadOnly Property IsSolidWorksValid() As Boolean
		Get
			' Checks only that a reference is held, not that the instance still responds.
			If MySldWorks Is Nothing Then
				Return False
			End If
			Return True
		End Get
	End Property

	Public ReadOnly Property CurrentModel() As SolidWorksModel
		Get
			Return (MyModelDoc)
		End Get
	End Property

	Public Sub SendMsgToUser(ByVal Title As String, ByVal Message As String)
		' Title and message are separated by two LF+CR pairs, which leaves a blank line between
		' them.
		MySldWorks.SendMsgToUser2(Title + vbLf + vbCr + vbLf + vbCr + Message, 0, 0)
	End Sub

	Public Function SolidWorksHasOpenDocs() As Boolean
		' Overwrites SWModelDoc but not MyModelDoc, so CurrentModel can still refer to an earlier
		' document.
		SWModelDoc = CType(MySldWorks.ActiveDoc, ModelDoc2)
		If SWModelDoc Is Nothing Then
			Return False
		End If
		Return True
	End Function

	Public Function ActivateModel(ByVal FileName As String) As Boolean
		Dim docError As Integer
		Try
			' Any COM exception becomes False, and docError is not reported.
			SWModelDoc = CType(MySldWorks.ActivateDoc2(FileName, True, docError), ModelDoc2)
			If SWModelDoc Is Nothing Then
				Return False
			End If
			MyModelDoc = New SolidWorksModel(SWModelDoc)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	Public Enum FileOpenErrors

		Success = 0

		FileNotFound = 1

		FutureVersion = 2

		IncorrectFileType = 3

		UnknownError = 4

	End Enum

	Public Function OpenFile(ByVal FileName As String) As FileOpenErrors
		Dim swError As swFileLoadError_e
		Dim swWarnings As swFileLoadWarning_e
		Dim swActivateDocError As swActivateDocError_e

		Try
			' If the first attempt throws, Reconnect starts a fresh SldWorks instance and the open
			' is retried once; a second exception yields UnknownError.
			OpenFile(FileName, swError, swWarnings, swActivateDocError)
		Catch ex As Exception
			Try
				Reconnect()
				OpenFile(FileName, swError, swWarnings, swActivateDocError)
			Catch ex1 As Exception
				Return FileOpenErrors.UnknownError
			End Try
		End Try

		' A file whose title is already open counts as a failure here, not as reuse of the open
		' document.
		If swError <> 0 Then
			Select Case (swError)
				Case swFileLoadError_e.swGenericError
					Return FileOpenErrors.UnknownError
				Case swFileLoadError_e.swFileNotFoundError
					Return FileOpenErrors.FileNotFound
				Case swFileLoadError_e.swFileWithSameTitleAlreadyOpen
					Return FileOpenErrors.UnknownError
				Case swFileLoadError_e.swFutureVersion
					Return FileOpenErrors.FutureVersion
				Case Else
					Return FileOpenErrors.UnknownError
			End Select
		End If

		' Have document. Check for warnings.
		Dim swWarning As swFileLoadWarning_e = swWarnings

		' Make sure the document activates
		If swActivateDocError <> 0 Then
			' Only the generic activate error fails here; other activate codes fall through, and
			' success then depends on SWModelDoc being non-null.
			If swActivateDocError = swActivateDocError_e.swGenericActivateError Then
				Return FileOpenErrors.UnknownError
			End If
		End If

		If SWModelDoc IsNot Nothing Then
			' For example, a title of "Bracket.SLDPRT" stores "Bracket".
			CurrentModelName = Path.GetFileNameWithoutExtension(SWModelDoc.GetTitle())
			MyModelDoc = New SolidWorksModel(SWModelDoc)
		Else
			Return FileOpenErrors.UnknownError
		End If

		Return FileOpenErrors.Success
	End Function

	Public Sub OpenFile(ByVal fileName As String, ByRef swError As swFileLoadError_e, ByRef swWarnings As swFileLoadWarning_e, ByRef swActivateError As swActivateDocError_e)
		Dim lErrors As Integer
		Dim lWarnings As Integer
		Dim lActivateError As Integer

		' The ordinal, case-insensitive compare matches ".SLDPRT" and ".sldprt" alike; any
		' extension other than part or assembly, even an unknown one, is opened as a drawing.
		If String.Compare(Path.GetExtension(fileName), Strings.SolidWorks_Part_Extension_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 Then
			SWModelDoc = MySldWorks.OpenDoc6(fileName, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent, "", lErrors, lWarnings)
		ElseIf String.Compare(Path.GetExtension(fileName), Strings.SolidWorks_Assembly_Extension_LowerCase, StringComparison.OrdinalIgnoreCase) = 0 Then
			SWModelDoc = MySldWorks.OpenDoc6(fileName, swDocumentTypes_e.swDocASSEMBLY, swOpenDocOptions_e.swOpenDocOptions_Silent, "", lErrors, lWarnings)
		Else
			SWModelDoc = MySldWorks.OpenDoc6(fileName, swDocumentTypes_e.swDocDRAWING, swOpenDocOptions_e.swOpenDocOptions_Silent, "", lErrors, lWarnings)
		End If

		swError = CType(lErrors, swFileLoadError_e)


		swWarnings = CType(lWarnings, swFileLoadWarning_e)
		' Activation runs only when the open reported no error; otherwise lActivateError stays 0
		' and the caller sees no activate error.
		If swError = 0 Then
			SWModelDoc = CType(MySldWorks.ActivateDoc2(fileName, True, lActivateError), ModelDoc2)
		End If
		swActivateError = CType(lActivateError, swActivateDocError_e)
	End Sub

	''' <summary>
	''' An empty name attaches to whatever document is active, and the wrapper receives Nothing if
	''' none is open; CurrentModelName is not updated either way.
	''' </summary>
	Public Sub AttachToCurrentFile(Optional ByVal FileName As String = "")
		Dim lActivateError As Integer

		If FileName = [String].Empty Then
			If MySldWorks IsNot Nothing Then
				SWModelDoc = CType(MySldWorks.ActiveDoc, ModelDoc2)
				MyModelDoc = New SolidWorksModel(SWModelDoc)
			End If
		Else
			If MySldWorks IsNot Nothing Then
				SWModelDoc = CType(MySldWorks.ActivateDoc2(FileName, True, lActivateError), ModelDoc2)
				MyModelDoc = New SolidWorksModel(SWModelDoc)
			End If
		End If
	End Sub

	''' <summary>
	''' If CloseDoc throws, the method returns False and the cached documents are kept.
	''' </summary>
	Public Function CloseFile(ByVal FileName As String) As Boolean
		Try
			MySldWorks.CloseDoc(FileName)
			SWModelDoc = Nothing
			MyModelDoc = Nothing
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	Public Sub CloseFile()

		' No exception handling here, so a failure in CloseDoc leaves the state unchanged.
		MySldWorks.CloseDoc(CurrentModelName)
		CurrentModelName = String.Empty
		SWModelDoc = Nothing
		MyModelDoc = Nothing
	End Sub

	''' <summary>
	''' Unlike Dispose, this shuts SolidWorks down and then forces collection so that finalizers for
	''' the dropped COM wrappers can run.
	''' </summary>
	Public Sub Close()
		MyModelDoc = Nothing
		SWModelDoc = Nothing
		If MySldWorks IsNot Nothing Then
			MySldWorks.ExitApp()
		End If
		MySldWorks = Nothing
		GC.Collect()
		GC.WaitForPendingFinalizers()
	End Sub

	''' <summary>
	''' Set the SolidWorks Version for future operation
	''' Starting with SolidWorks 2008, GUI hangs if Preview Window was open and the Part/Assembly Revision do not match active SolidWorks Version, so we set the version to past-Revision if there is a mismatch
	''' </summary>
	''' <param name="Revision"></param>
	Private Sub SetVersionInfo(ByVal Revision As String)
		' Expects at least three dot-separated integers; Integer.Parse throws otherwise. If any of
		' the first three is negative, only a major above 13 triggers the setting. Otherwise
		' "14.0.0" compares at or above 13.2 and the preference is set, while "13.1.5" falls below
		' it and nothing changes.
		Const PreviousSolidWorksVersion As Integer = 2
		Dim bRevIsNeg As Boolean = False

		Dim RevisionTokens As String() = Revision.Split("."c)

		For index As Integer = 0 To 3 - 1
			Dim num As Integer = Integer.Parse(RevisionTokens(index))
			If num < 0 Then
				bRevIsNeg = True
				Exit For
			End If
		Next index

		If bRevIsNeg Then
			Dim num As Integer = Integer.Parse(RevisionTokens(0))
			If num > 13 Then
				MySldWorks.SetUserPreferenceIntegerValue(237, PreviousSolidWorksVersion)
			End If
		Else
			' The Version constructor needs two to four numeric components.
			Dim oVerNew As New Version(Revision)
			If oVerNew.CompareTo(New Version(13, 2)) >= 0 Then
				MySldWorks.SetUserPreferenceIntegerValue(237, PreviousSolidWorksVersion)
			End If
		End If
	End Sub

	''' <summary>
	''' The cached documents belong to the old connection, so they are cleared before a new
	''' SldWorksClass instance is created.
	''' </summary>
	Private Sub Reconnect()
		MyModelDoc = Nothing
		SWModelDoc = Nothing
		MySldWorks = Nothing
		MySldWorks = New SldWorksClass
	End Sub

	Public Sub QuitModel(ByVal FileName As String)
		' Unlike the parameterless overload, exceptions from QuitDoc propagate before the
		' references are cleared.
		MySldWorks.QuitDoc(FileName)
		MyModelDoc = Nothing
		SWModelDoc = Nothing
	End Sub

	Public Sub QuitModel()
		Try
			' Exceptions are swallowed so the cached documents are always cleared, even if
			' CurrentModelName is stale or empty.
			MySldWorks.QuitDoc(CurrentModelName)
		Catch ex As Exception
		End Try
		MyModelDoc = Nothing
		SWModelDoc = Nothing
	End Sub

	Public Function ReplaceReferencedDocument(ByVal Parent As String, ByVal OldChild As String, ByVal NewChild As String) As Boolean
		' Passes straight through to SolidWorks and returns its result unchanged.
		Return MySldWorks.ReplaceReferencedDocument(Parent, OldChild, NewChild)
	End Function

	''' <summary>
	''' Only drops references; SolidWorks keeps running, unlike after Close.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		If Not boolDispose Then
			boolDispose = True
			GC.SuppressFinalize(Me)
			MyModelDoc = Nothing
			SWModelDoc = Nothing
			MySldWorks = Nothing
		End If
	End Sub

End Class

''' <summary>
''' Tree node for an assembly hierarchy with selection and presence flags; the shown code does not
''' connect it to SolidWorksApplication.
''' </summary>
Public Class SolidWorksAssembly
	''' <summary>
	''' Assembly Base Name
	''' </summary>
	Public AssemblyName As String

	''' <summary>
	''' Assembly File Name
	''' </summary>
	Public AssemblyFileName As String

	''' <summary>
	''' Assembly Child Assemblies
	''' </summary>
	Public AssemblyChildren As New List(Of SolidWorksAssembly)

	''' <summary>
	''' Assembly Child Assembly Count
	''' </summary>
	Public ChildrenCount As Integer

	''' <summary>
	''' Flag to indicate if assembly has subassemblies
	''' </summary>
	Public HasChildren As Boolean

	''' <summary>
	''' Flag to indicate if the assembly is selected for the model update
	''' </summary>
	Public IsSelected As Boolean

	''' <summary>
	''' flag to indicate if the assembly was present in a SolidWorks model or saved QuadeFen recipe
	''' </summary>
	Public NotInSolidWorks As Boolean

	''' <summary>
	''' Constructor for Assembly
	''' </summary>
	Public Sub New(ByVal AssemblyNameIn As String)
		AssemblyName = AssemblyNameIn
	End Sub

	''' <summary>
	''' add child assembly structure
	''' </summary>
	Public Sub AddChild(ByVal ChildIn As SolidWorksAssembly)
		AssemblyChildren.Add(ChildIn)
		' ChildrenCount and HasChildren stay consistent only when children come through AddChild;
		' adding to AssemblyChildren directly bypasses them, and duplicates are accepted.
		ChildrenCount += 1
		HasChildren = True
	End Sub

End Class
