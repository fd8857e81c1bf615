'**********************************************************************
' IconList
'
' Gives Imagelist's functionalities
' to raw icons stores in ImageList
' structures.
'**********************************************************************
Imports System.Runtime.InteropServices
Imports System.Drawing

Namespace Windows
''' <summary>
''' Wraps a native image list that holds icons.
''' </summary>
''' <remarks></remarks>
Public Class IconList
    Implements IDisposable


    '**********************************************************************
    ' Private structures
    ' Structure used by ImageList_DrawIndirect
    '**********************************************************************
    <StructLayoutAttribute(LayoutKind.Sequential)> Private Structure IMAGELISTDRAWPARAMS
        ''' <summary>
        ''' Layout is sequential, so field order and sizes must match the native
        ''' IMAGELISTDRAWPARAMS. cbSize must hold the marshalled size.
        ''' </summary>
        Dim cbSize As Integer
        Dim hIml As IntPtr
        Dim i As Integer
        Dim hDc As IntPtr
        Dim x As Integer
        Dim y As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim xBitmap As Integer
        Dim yBitmap As Integer
        Dim rgbBk As IntPtr
        Dim rgbFg As IntPtr
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> Dim fStyle As Integer
        Dim dwRop As Integer
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> Dim fState As Integer
        Dim Frame As Integer
        Dim crEffect As Integer
    End Structure

    '**********************************************************************
    ' Private enumerations
    '**********************************************************************
    Private Enum ImageListCFlags
        ILC_MASK = &H1
        ILC_COLOR = &H0
        ILC_COLORDDB = &HFE
        ILC_COLOR4 = &H4
        ILC_COLOR8 = &H8
        ILC_COLOR16 = &H10
        ILC_COLOR24 = &H18
        ILC_COLOR32 = &H20
        ILC_PALETTE = &H800
        ILC_MIRROR = &H2000
        ILC_PERITEMMIRROR = &H8000
    End Enum

    ''' <summary>
    ''' Specifies the states of the ImageList
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ImageListDFlags
        ''' <summary>
        ''' Several members share values: ILD_SELECTED, ILD_BLEND50 and ILD_BLEND are all &amp;H4,
        ''' and ILD_FOCUS equals ILD_BLEND25. ToString on such a value may show any of those names.
        ''' </summary>
        ILD_NORMAL = &H0
        ILD_TRANSPARENT = &H1
        ILD_MASK = &H10
        ILD_IMAGE = &H20
        ILD_ROP = &H40
        ILD_BLEND25 = &H2
        ILD_BLEND50 = &H4
        ILD_OVERLAYMASK = &HF00
        ILD_PRESERVEALPHA = &H1000
        ILD_SCALE = &H2000
        ILD_DPISCALE = &H4000
        ILD_SELECTED = &H4
        ILD_FOCUS = &H2
        ILD_BLEND = &H4
    End Enum

    '**********************************************************************
    ' Private functions
    '**********************************************************************
    Private Declare Function ImageList_Create Lib "comctl32.dll" ( _
            ByVal cx As Integer, _
            ByVal cy As Integer, _
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal Flags As ImageListCFlags, _
            ByVal cInitial As Integer, _
            ByVal cGrow As Integer) As IntPtr

    Private Declare Function ImageList_Destroy Lib "comctl32.dll" ( _
            ByVal hIml As IntPtr) As Boolean

    ''' <summary>
    ''' Index -1 appends the icon. The call returns the new index, or -1 on failure.
    ''' </summary>
    Private Declare Function ImageList_ReplaceIcon Lib "comctl32.dll" ( _
            ByVal hIml As IntPtr, _
            ByVal i As Integer, _
            ByVal hIcon As IntPtr) As Integer


    ''' <summary>
    ''' Index -1 removes every image.
    ''' </summary>
    Private Declare Function ImageList_Remove Lib "comctl32.dll" ( _
            ByVal hIml As IntPtr, _
            ByVal Index As Integer) As Boolean

    Private Declare Function ImageList_GetImageCount Lib "comctl32.dll" ( _
            ByVal hIml As IntPtr) As Integer

    Private Declare Function ImageList_Draw Lib "comctl32.dll" ( _
            ByVal hIml As IntPtr, _
            ByVal Index As Integer, _
            ByVal hDc As IntPtr, _
            ByVal x As Integer, _
            ByVal y As Integer, _
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal fStyle As ImageListDFlags) As Boolean

    Private Declare Function ImageList_DrawIndirect Lib "comctl32.dll" ( _
            ByVal drawParams As IMAGELISTDRAWPARAMS) As Boolean

    Private Declare Function DeleteObject Lib "gdi32.dll" _
            (ByVal hObj As IntPtr) As Boolean

    '**********************************************************************
    ' Private/Public fields
    '**********************************************************************
    Private ptrImageList As IntPtr

    '**********************************************************************
    ' Public Functions
    '**********************************************************************
    ''' <summary>
    ''' Creates a blank IconList.
    ''' </summary>
    ''' <param name="Width"></param>
    ''' <param name="Height"></param>
    ''' <remarks></remarks>
    Sub New(ByVal Width As Integer, ByVal Height As Integer)
        ' The defaults leave room for one icon and grow the list by one at a time.
        MyClass.New(Width, Height, 1, 1)
    End Sub


    ''' <summary>
    ''' Creates a blank IconList.
    ''' </summary>
    ''' <param name="Width"></param>
    ''' <param name="Height"></param>
    ''' <param name="InitialCapacity"></param>
    ''' <remarks></remarks>
    Sub New(ByVal Width As Integer, ByVal Height As Integer, ByVal InitialCapacity As Integer)
        MyClass.New(Width, Height, InitialCapacity, 1)
    End Sub

    ''' <summary>
    ''' Creates a blank IconList.
    ''' </summary>
    ''' <param name="Width"></param>
    ''' <param name="Height"></param>
    ''' <param name="InitialCapacity"></param>
    ''' <param name="GrowSize"></param>
    ''' <remarks></remarks>
    Sub New(ByVal Width As Integer, ByVal Height As Integer, ByVal InitialCapacity As Integer, ByVal GrowSize As Integer)
        ' 32-bit colour plus a mask keeps icon transparency. Width and Height fix the size of
        ' every icon in the list.
        ptrImageList = ImageList_Create(Width, Height, ImageListCFlags.ILC_MASK Or ImageListCFlags.ILC_COLOR32, InitialCapacity, GrowSize)
        ' A zero handle means creation failed. Throwing here means every constructed instance
        ' holds a real native list.
        If ptrImageList.Equals(IntPtr.Zero) Then Throw New ImageListNotCreatedException
    End Sub


    ''' <summary>
    ''' Adds an icon to the iconlists
    ''' </summary>
    ''' <param name="Icon"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Add(ByVal Icon As Icon) As Boolean
        ' The native list keeps its own copy of the icon image, so the Icon can be disposed after
        ' Add.
        Dim ptrIcon As IntPtr = Icon.Handle
        ' DO NOT USE GDI+ TO SAVE IMAGELIST VARIABLE
        ' GDI+ BITMAP STRUCTURE IS NOT COMPATIBLE WITH GDI BITMAP STRUCTURE USED IN IMAGELIST
        Return (ImageList_ReplaceIcon(ptrImageList, -1, ptrIcon) <> -1)
    End Function

    ''' <summary>
    ''' Removes an icon to the iconlists
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Remove(ByVal Index As Integer) As Boolean
        ' An out-of-range index returns False rather than throwing. Icons after the removed one
        ' shift down by one index.
        Return ImageList_Remove(ptrImageList, Index)
    End Function

    ''' <summary>
    ''' Removes all icons to the iconlists
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RemoveAll() As Boolean
        Return ImageList_Remove(ptrImageList, -1)
    End Function

    ''' <summary>
    ''' Count of Icons stored
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return ImageList_GetImageCount(ptrImageList)
        End Get
    End Property


    ''' <summary>
    ''' The handle of the imagelist structure created
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property Handle() As IntPtr
        Get
            ' The handle becomes invalid after Dispose, so callers must not keep it past the
            ' list's lifetime.
            Return ptrImageList
        End Get
    End Property

    ''' <summary>
    ''' Draw an icon in a DC
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <param name="Destination"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Draw(ByVal Index As Integer, ByVal Destination As Graphics, ByVal x As Integer, ByVal y As Integer) As Boolean
        ' While the HDC is held the Graphics object cannot be used. ReleaseHdc sits in Finally so
        ' it runs even if drawing fails.
        Dim hDc As IntPtr = Destination.GetHdc()
        Try
            ' ILD_TRANSPARENT draws through the mask, so the background stays visible outside the
            ' icon shape.
            Return ImageList_Draw(ptrImageList, Index, hDc, x, y, ImageListDFlags.ILD_TRANSPARENT)
        Finally
            Destination.ReleaseHdc(hDc)
        End Try
    End Function

    ''' <summary>
    ''' Disposes the object
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        ' A Static local in an instance method is kept per instance, so this flag tracks this list
        ' only.
        Static disposed As Boolean = False

        ' The lock ensures that concurrent Dispose calls destroy the native list only once.
        SyncLock Me
            If Not disposed Then
                disposed = True
                ImageList_Destroy(ptrImageList)
            End If
        End SyncLock
    End Sub
End Class


''' <summary>
''' Thrown when ImageList_Create returns a zero handle.
''' </summary>
Public Class ImageListNotCreatedException
    Inherits Exception

    Public Sub New()
    End Sub
End Class
End Namespace
