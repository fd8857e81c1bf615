' Wraps the Windows theme API (uxtheme) together with a few GDI and user32 calls. VisualStyles
' answers shared questions about the current theme. It also opens theme data for a control and a
' class name, handing the handle to a new VisualStyle, or returning Nothing when opening throws or
' yields a zero handle. VisualStyle keeps that control and handle, and most of its methods pass
' the handle to a native call. The theme drawing methods convert a .NET Rectangle, or the
' control's size, into a RECT and return whether the call gave S_OK. Dispose closes the handle
' once.
Imports System.Runtime.InteropServices

Namespace Windows.Themes

  Public Class VisualStyles

    ''' <summary>
    ''' HRESULT success code; any other return counts as failure.
    ''' </summary>
    Private Const S_OK As Integer = 0

    ''' <summary>
    ''' Buffers of 255 characters are passed as output strings, and the name is returned without
    ''' the nulls after it. Returns Nothing when the call does not return S_OK.
    ''' </summary>
    Public Shared ReadOnly Property FileName() As String
      Get
        Dim NameBuffer As String = New String(Chr(0), 255)
        Dim ColourBuffer As String = New String(Chr(0), 255)
        Dim SizeBuffer As String = New String(Chr(0), 255)
        If GetCurrentThemeName(NameBuffer, 255, ColourBuffer, 255, SizeBuffer, 255) = S_OK Then
          Return NameBuffer.TrimEnd(Chr(0))
        Else
          Return vbNullString
        End If
      End Get
    End Property
    Public Shared ReadOnly Property Active() As Boolean
      Get
        Try
          ' Any exception from the native call, such as uxtheme.dll not being loadable, is
          ' reported as no active theme.
          Return IsThemeActive()
        Catch ex As Exception
          Return False
        End Try
      End Get
    End Property
    Public Shared ReadOnly Property ActiveForApplication() As Boolean
      Get
        ' Unlike Active, this catches nothing, so a failure to reach the DLL propagates to the
        ' caller.
        Return IsAppThemed()
      End Get
    End Property


    Public Shared Function Open(ByVal Control As Control, ByVal [Class] As String) As VisualStyle
      Dim ptrThemeHandle As IntPtr
      Try
        ' Reading Control.Handle creates the window if it does not exist yet, so the control gets
        ' a handle as a side effect.
        ptrThemeHandle = OpenThemeData(Control.Handle, [Class])
      Catch ex As Exception
        Return Nothing
      End Try
      ' A zero handle means no theme data matched the class list, and the caller gets Nothing
      ' rather than an unusable wrapper.
      If Not ptrThemeHandle.Equals(IntPtr.Zero) Then
        Return New VisualStyle(Control, ptrThemeHandle)
      Else
        Return Nothing
      End If
    End Function
    Public Shared Function Open(ByVal Control As Control, ByVal [Class] As StyleClass) As VisualStyle
      ' The enum member name is upper-cased to form the class list string, e.g. StyleClass.Edit
      ' becomes "EDIT".
      Return Open(Control, [Class].ToString().ToUpper())
    End Function

    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function IsThemeActive() As Boolean
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function IsAppThemed() As Boolean
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function OpenThemeData(ByVal hWnd As IntPtr, ByVal ClassList As String) As IntPtr
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetCurrentThemeName(<Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal FileName As String, ByVal FileNameLen As Integer, <Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal ColourScheme As String, ByVal ColourSchemeLen As Integer, <Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal Size As String, ByVal SizeLen As Integer) As Integer
    End Function

  End Class

  Public Class VisualStyle
    Implements IDisposable


    <System.Runtime.InteropServices.DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function CloseThemeData(ByVal hTheme As IntPtr) As Integer
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function DrawThemeBackground(ByVal hTheme As IntPtr, ByVal hDc As IntPtr, ByVal partId As Integer, ByVal stateId As Integer, ByRef rect As RECT, ByRef clipRect As RECT) As Integer
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function DrawThemeIcon(ByVal hTheme As IntPtr, ByVal hDc As IntPtr, ByVal partId As Integer, ByVal stateId As Integer, ByRef rect As RECT, ByVal hIml As IntPtr, ByVal Index As Integer) As Integer
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function DrawThemeText(ByVal hTheme As IntPtr, ByVal hDc As IntPtr, ByVal partId As Integer, ByVal stateId As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal Text As String, ByVal CharCount As Integer, ByVal Flags As TextFormatting, ByVal Greyed As Integer, ByRef rect As RECT) As Integer
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function DrawThemeEdge(ByVal hTheme As IntPtr, ByVal hDc As IntPtr, ByVal partId As Integer, ByVal stateId As Integer, ByRef Rect As RECT, <MarshalAs(UnmanagedType.U4)> ByVal EdgeStyle As EdgeStyle, <MarshalAs(UnmanagedType.U4)> ByVal EdgeFlags As EdgeFlags, ByVal ContentRect As System.IntPtr) As Integer
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function HitTestThemeBackground(ByVal hTheme As IntPtr, ByVal hDc As IntPtr, ByVal partId As Integer, ByVal stateId As Integer, <MarshalAs(UnmanagedType.U4)> ByVal Options As HitTestOptions, ByRef rect As RECT, ByVal hRgn As IntPtr, ByVal ptTest As POINT, <MarshalAs(UnmanagedType.U4)> ByRef HitTestCode As HitTestResult) As Integer
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetThemeColor(ByVal hTheme As IntPtr, ByVal partId As Integer, ByVal stateId As Integer, ByVal propId As Integer, ByRef Colour As Integer) As Integer
    End Function
    <DllImportAttribute("uxtheme.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetThemeSysColor(ByVal hTheme As IntPtr, ByVal iColorId As Integer) As Integer
    End Function
    <DllImportAttribute("gdi32.dll", CharSet:=CharSet.Unicode)> Private Shared Function SelectObject(ByVal hDc As IntPtr, ByVal hGdiObj As IntPtr) As IntPtr
    End Function
    <DllImportAttribute("user32.dll", CharSet:=CharSet.Unicode)> Private Shared Function DrawFocusRect(ByVal hDc As IntPtr, ByRef rect As RECT) As Boolean
    End Function
    <DllImportAttribute("user32.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetWindowDC(ByVal hWnd As IntPtr) As IntPtr
    End Function
    <DllImportAttribute("user32.dll", CharSet:=CharSet.Unicode)> Private Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDc As IntPtr) As Integer
    End Function
    <DllImportAttribute("gdi32.dll", CharSet:=CharSet.Unicode)> Private Shared Function DeleteObject(ByVal hGdiObj As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Margin in pixels that DrawText keeps from each edge of the control.
    ''' </summary>
    Private Const TEXT_OFFSET As Integer = 6
    Private Const S_OK As Integer = 0

    ''' <summary>
    ''' Control whose size, font, handle or Graphics the overloads use when the caller supplies
    ''' none.
    ''' </summary>
    Private objControl As Control
    ''' <summary>
    ''' Theme handle from OpenThemeData; it is closed by Dispose.
    ''' </summary>
    Private ptrThemeHandle As IntPtr
    ''' <summary>
    ''' Friend, so code outside the assembly gets instances only through VisualStyles.Open.
    ''' </summary>
    Friend Sub New(ByVal Control As Control, ByVal ThemeHandle As IntPtr)
      objControl = Control
      ptrThemeHandle = ThemeHandle
    End Sub

    ''' <summary>
    ''' Converts the Rectangle into a RECT: Rectangle(2, 3, 10, 5) gives Left 2, Top 3, Right 12,
    ''' Bottom 8. It draws on the Graphics' device context.
    ''' </summary>
    Public Function DrawBackground(ByVal PartId As Integer, ByVal StateId As Integer, ByVal Rectangle As Drawing.Rectangle, ByVal g As Graphics) As Boolean
      Dim AcRect As New RECT
      Dim hDc As IntPtr

      hDc = g.GetHdc()
      AcRect.Top = Rectangle.Top
      AcRect.Left = Rectangle.Left
      AcRect.Right = Rectangle.Right
      AcRect.Bottom = Rectangle.Bottom
      ' The same RECT is passed as bounds and clip rectangle, so nothing is drawn outside it.
      Dim hr As Integer = DrawThemeBackground(ptrThemeHandle, hDc, PartId, StateId, AcRect, AcRect)
      ' The HDC is released before returning, because the Graphics cannot be used again while its
      ' HDC is held.
      g.ReleaseHdc(hDc)

      If hr = S_OK Then Return True Else Return False

    End Function

    Public Function DrawBackground(ByVal PartId As Integer, ByVal StateId As Integer, ByVal Rectangle As Drawing.Rectangle) As Boolean
      ' Each call creates a new Graphics for the control and draws in its coordinates.
      Return DrawBackground(PartId, StateId, Rectangle, objControl.CreateGraphics())
    End Function

    ''' <summary>
    ''' Covers the whole control from the origin: a 100 by 20 control gives RECT 0, 0, 100, 20.
    ''' </summary>
    Public Function DrawBackground(ByVal PartId As Integer, ByVal StateId As Integer, ByVal g As Graphics) As Boolean
      Dim AcRect As New RECT
      Dim hDc As IntPtr

      hDc = g.GetHdc()
      AcRect.Top = 0
      AcRect.Left = 0
      AcRect.Right = objControl.Width
      AcRect.Bottom = objControl.Height
      Dim hr As Integer = DrawThemeBackground(ptrThemeHandle, hDc, PartId, StateId, AcRect, AcRect)
      g.ReleaseHdc(hDc)

      If hr = S_OK Then Return True Else Return False

    End Function
    Public Function DrawBackground(ByVal PartId As Integer, ByVal StateId As Integer) As Boolean
      Return DrawBackground(PartId, StateId, objControl.CreateGraphics())
    End Function
    Public Function DrawBorder(ByVal PartId As Integer, ByVal StateId As Integer, ByVal Rectangle As Drawing.Rectangle, ByVal g As Graphics) As Boolean
      Dim AcRect As New RECT
      Dim hDc As IntPtr
      hDc = g.GetHdc()
      AcRect.Top = Rectangle.Top
      AcRect.Left = Rectangle.Left
      AcRect.Right = Rectangle.Right
      AcRect.Bottom = Rectangle.Bottom
      ' The corner flags (3, 6, 9, 12) are all subsets of BF_RECT (15), so the combined flags
      ' equal BF_RECT Or BF_FLAT. IntPtr.Zero asks for no content rectangle back.
      Dim hr As Integer = DrawThemeEdge(ptrThemeHandle, hDc, PartId, StateId, AcRect, EdgeStyle.SunkenOuter Or EdgeStyle.SunkenInner, EdgeFlags.BF_FLAT Or EdgeFlags.BF_BOTTOMLEFT Or EdgeFlags.BF_BOTTOMRIGHT Or EdgeFlags.BF_RECT Or EdgeFlags.BF_TOPLEFT Or EdgeFlags.BF_TOPRIGHT, IntPtr.Zero)
      g.ReleaseHdc(hDc)

      If hr = S_OK Then Return True Else Return False
    End Function
    Public Function DrawBorder(ByVal PartId As Integer, ByVal StateId As Integer, ByVal Rectangle As Drawing.Rectangle) As Boolean
      Return DrawBorder(PartId, StateId, Rectangle, objControl.CreateGraphics())
    End Function

    Public Function DrawBorder(ByVal PartId As Integer, ByVal StateId As Integer, ByVal g As Graphics) As Boolean
      ' Uses the whole control, so the border is drawn along its outer edge.
      Return DrawBorder(PartId, StateId, New Drawing.Rectangle(0, 0, objControl.Width, objControl.Height), g)
    End Function
    Public Function DrawBorder(ByVal PartId As Integer, ByVal StateId As Integer) As Boolean
      Return DrawBorder(PartId, StateId, objControl.CreateGraphics())
    End Function

    ''' <summary>
    ''' Returns -1 when the point hits the left resizing edge, 1 for the right edge, and 0 for any
    ''' other result or when the call fails.
    ''' </summary>
    Public Function HitTestX(ByVal PartId As Integer, ByVal StateId As Integer, ByVal Rectangle As Drawing.Rectangle, ByVal Point As Drawing.Point, ByVal g As Graphics) As Integer
      Dim AcPoint As New POINT
      Dim AcRect As New RECT
      Dim Result As HitTestResult

      AcRect.Left = Rectangle.Left
      AcRect.Top = Rectangle.Top
      AcRect.Right = Rectangle.Right
      AcRect.Bottom = Rectangle.Bottom
      AcPoint.X = Point.X
      AcPoint.Y = Point.Y

      ' Only left and right resizing edges are tested (options &H10 Or &H40). No DC or region is
      ' passed, so the test uses the RECT alone.
      If HitTestThemeBackground(ptrThemeHandle, IntPtr.Zero, PartId, StateId, HitTestOptions.ResizingLeft Or HitTestOptions.ResizingRight, AcRect, IntPtr.Zero, AcPoint, Result) = S_OK Then

        If Result = HitTestResult.Left Then
          Return -1
        ElseIf Result = HitTestResult.Right Then
          Return 1
        Else
          Return 0
        End If

      Else
        Return 0
      End If

    End Function


    ''' <summary>
    ''' Rect comes from position and size: Left 4, Top 2, Width 16, Height 16 gives RECT 4, 2, 20,
    ''' 18. The Handle of IconList is passed as the image list handle.
    ''' </summary>
    Public Function DrawIcon(ByVal PartId As Integer, ByVal StateId As Integer, ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal IconList As IconList, ByVal Index As Integer) As Boolean
      Dim RectBounds As New RECT
      Dim hDc As IntPtr

      ' A window DC covers the whole window, including any non-client area, so the coordinates are
      ' relative to the window's top-left corner.
      hDc = GetWindowDC(objControl.Handle)
      RectBounds.Top = Top
      RectBounds.Left = Left
      RectBounds.Right = Left + Width
      RectBounds.Bottom = Top + Height
      ' The window DC is released on both outcomes, before the result is returned.
      If DrawThemeIcon(ptrThemeHandle, hDc, PartId, StateId, RectBounds, IconList.Handle, Index) = S_OK Then
        ReleaseDC(objControl.Handle, hDc)
        Return True
      Else
        ReleaseDC(objControl.Handle, hDc)
        Return False
      End If

    End Function

    Public Function DrawText(ByVal PartId As Integer, ByVal StateId As Integer, ByVal Text As String) As Boolean

      Return DrawText(PartId, StateId, Text, ContentAlignment.TopLeft, 0, 0)
    End Function
    ''' <summary>
    ''' dX and dY shrink the text area from one side. A non-negative value moves the left or top
    ''' edge inward, and a negative one pulls the right or bottom edge in. For a width of 100, dX 10
    ''' gives Left 16, Right 94, and dX -10 gives Left 6, Right 84.
    ''' </summary>
    Public Function DrawText(ByVal PartId As Integer, ByVal StateId As Integer, ByVal Text As String, ByVal TextAlignment As ContentAlignment, ByVal dX As Integer, ByVal dY As Integer) As Boolean
      Dim Alignment As TextFormatting
      Dim ptrDc As IntPtr
      Dim ptrNewFont As IntPtr
      Dim ptrOldFont As IntPtr
      Dim AcRect As New RECT

      ptrDc = GetWindowDC(objControl.Handle)

      If dX >= 0 Then
        AcRect.Left = dX + TEXT_OFFSET
        AcRect.Right = objControl.Width - TEXT_OFFSET
      Else
        AcRect.Left = TEXT_OFFSET
        AcRect.Right = objControl.Width + dX - TEXT_OFFSET
      End If

      If dY >= 0 Then
        AcRect.Top = dY + TEXT_OFFSET
        AcRect.Bottom = objControl.Height - TEXT_OFFSET
      Else
        AcRect.Top = TEXT_OFFSET
        AcRect.Bottom = objControl.Height + dY - TEXT_OFFSET
      End If
      ' Nothing becomes an empty string, so Text.Length below cannot throw.
      If Text Is Nothing Then Text = ""

      ' Maps all nine ContentAlignment values; any other value leaves Alignment at 0, which is
      ' top-left since DT_TOP and DT_LEFT are both 0.
      Select Case TextAlignment
        Case ContentAlignment.BottomCenter
          Alignment = TextFormatting.DT_BOTTOM Or TextFormatting.DT_CENTER
        Case ContentAlignment.BottomLeft
          Alignment = TextFormatting.DT_BOTTOM
        Case ContentAlignment.BottomRight
          Alignment = TextFormatting.DT_BOTTOM Or TextFormatting.DT_RIGHT
        Case ContentAlignment.MiddleCenter
          Alignment = TextFormatting.DT_VCENTER Or TextFormatting.DT_CENTER
        Case ContentAlignment.MiddleLeft
          Alignment = TextFormatting.DT_VCENTER
        Case ContentAlignment.MiddleRight
          Alignment = TextFormatting.DT_VCENTER Or TextFormatting.DT_RIGHT
        Case ContentAlignment.TopCenter
          Alignment = TextFormatting.DT_CENTER
        Case ContentAlignment.TopLeft
          Alignment = TextFormatting.DT_TOP
        Case ContentAlignment.TopRight
          Alignment = TextFormatting.DT_RIGHT
      End Select
      ' Single-line mode is always added; vertical centring and bottom alignment take effect only
      ' with it.
      Alignment = Alignment Or TextFormatting.DT_SINGLELINE
      ' ToHfont creates a new GDI font handle that this method owns and must delete.
      ptrNewFont = objControl.Font.ToHfont()
      ptrOldFont = SelectObject(ptrDc, ptrNewFont)
      ' The old font is selected back on both outcomes, so the DC keeps the font it had before
      ' this call; then the new font and the DC are released.
      If DrawThemeText(ptrThemeHandle, ptrDc, PartId, StateId, Text, Text.Length, Alignment, 0, AcRect) = S_OK Then
        SelectObject(ptrDc, ptrOldFont)
        DeleteObject(ptrNewFont)
        ReleaseDC(objControl.Handle, ptrDc)
        Return True
      Else
        SelectObject(ptrDc, ptrOldFont)
        DeleteObject(ptrNewFont)
        ReleaseDC(objControl.Handle, ptrDc)
        Return False
      End If

    End Function

    ''' <summary>
    ''' Draws a focus rectangle inset 3 pixels from the window's edges: an 80 by 24 control gives
    ''' RECT 3, 3, 77, 21. The result is DrawFocusRect's own success flag.
    ''' </summary>
    Public Function DrawFocus() As Boolean
      Dim ptrDc As IntPtr
      Dim AcRect As New RECT

      ptrDc = GetWindowDC(objControl.Handle)
      AcRect.Top = 3
      AcRect.Left = 3
      AcRect.Right = objControl.Width - 3
      AcRect.Bottom = objControl.Height - 3

      DrawFocus = DrawFocusRect(ptrDc, AcRect)
      ReleaseDC(objControl.Handle, ptrDc)
    End Function

    Public Function GetSysColour(ByVal ColourId As Integer) As Drawing.Color
      ' GetThemeSysColor returns a Win32 COLORREF, which FromWin32 turns into a Color.
      Return System.Drawing.ColorTranslator.FromWin32(GetThemeSysColor(ptrThemeHandle, ColourId))
    End Function

    ''' <summary>
    ''' When GetThemeColor fails, no Return runs, so the result is the default Color value.
    ''' </summary>
    Public Function GetColour(ByVal PartId As Integer, ByVal StateId As Integer, ByVal PropId As Integer) As Drawing.Color
      Dim retVal As Integer

      If GetThemeColor(ptrThemeHandle, PartId, StateId, PropId, retVal) = S_OK Then
        Return System.Drawing.ColorTranslator.FromWin32(retVal)
      End If
    End Function


#Region "  IDisposable Support  "
    Public Sub Dispose() Implements System.IDisposable.Dispose
      ' A Static local in an instance method is kept per instance, so only the first Dispose of
      ' each object closes the handle.
      Static disposed As Boolean = False

      ' The lock keeps two threads from both seeing disposed as False and closing the handle
      ' twice.
      SyncLock Me
        If disposed = False Then
          disposed = True
          CloseThemeData(ptrThemeHandle)
        End If
      End SyncLock
    End Sub
#End Region


    ''' <summary>
    ''' Border-side flags for DrawThemeEdge; the corner members are unions of two sides, e.g.
    ''' BF_TOPLEFT 3 = BF_LEFT 1 Or BF_TOP 2.
    ''' </summary>
    Private Enum EdgeFlags As Integer
      BF_LEFT = 1
      BF_TOP = 2
      BF_RIGHT = 4
      BF_BOTTOM = 8
      BF_TOPLEFT = 3
      BF_TOPRIGHT = 6
      BF_BOTTOMLEFT = 9
      BF_BOTTOMRIGHT = 12
      BF_RECT = (1 Or 2 Or 4 Or 8)
      BF_DIAGONAL = 16
      BF_DIAGONAL_ENDTOPRIGHT = (2 Or 4 Or 16)
      BF_DIAGONAL_ENDTOPLEFT = (1 Or 2 Or 16)
      BF_DIAGONAL_ENDBOTTOMLEFT = (1 Or 8 Or 16)
      BF_DIAGONAL_ENDBOTTOMRIGHT = (4 Or 8 Or 16)
      BF_MIDDLE = 2048  ' fill in the middle
      BF_SOFT = 4096         ' for softer buttons
      BF_ADJUST = 8192       ' calculate the space left over
      BF_FLAT = 16384  ' for flat rather than 3D borders
      BF_MONO = 32768  ' for monochrome borders
    End Enum
    ''' <summary>
    ''' DrawText format flags; DT_TOP and DT_LEFT are 0, so a value with no position bits means
    ''' top-left.
    ''' </summary>
    Private Enum TextFormatting As Integer
      DT_TOP = 0
      DT_LEFT = 0
      DT_CENTER = 1
      DT_RIGHT = 2
      DT_VCENTER = 4
      DT_BOTTOM = 8
      DT_WORDBREAK = 16
      DT_SINGLELINE = 32
      DT_EXPANDTABS = 64
      DT_TABSTOP = 128
      DT_NOCLIP = 256
      DT_EXTERNALLEADING = 512
      DT_CALCRECT = 1024
      DT_NOPREFIX = 2048
      DT_INTERNAL = 4096
      DT_EDITCONTROL = 8192
      DT_PATH_ELLIPSIS = 16384
      DT_END_ELLIPSIS = 32768
      DT_MODIFYSTRING = 65536
      DT_RTLREADING = 131072
      DT_WORD_ELLIPSIS = 262144
      DT_NOFULLWIDTHCHARBREAK = 524288
      DT_HIDEPREFIX = 1048576
      DT_PREFIXONLY = 2097152
    End Enum

    ''' <summary>
    ''' Options for HitTestThemeBackground; HitTestX combines only the left and right resizing bits.
    ''' </summary>
    Private Enum HitTestOptions As Integer
      BackgroundSegment = &H0
      FixedBorder = &H2
      Caption = &H4
      ResizingLeft = &H10
      ResizingTop = &H20
      ResizingRight = &H40
      ResizingBottom = &H80
      ResizingAll = &HF0
      SizingTemplate = &H100
      SystemSizeMargins = &H200
    End Enum
    ''' <summary>
    ''' Only Left and Right are compared in HitTestX; every other code maps to 0 there.
    ''' </summary>
    Private Enum HitTestResult As Integer
      Left = 10
      Right = 11
      Client = 1
      Border = 18
    End Enum
    ''' <summary>
    ''' Sequential layout keeps X then Y in the order the native POINT expects.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential)> Private Structure POINT
      Public X As Integer
      Public Y As Integer
    End Structure
    ''' <summary>
    ''' Field order Left, Top, Right, Bottom matches the native RECT, which is why it can be passed
    ''' ByRef directly.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential)> Private Structure RECT
      Public Left As Integer
      Public Top As Integer
      Public Right As Integer
      Public Bottom As Integer
    End Structure
    ''' <summary>
    ''' Edge styles for DrawThemeEdge; DrawBorder combines SunkenOuter and SunkenInner.
    ''' </summary>
    Private Enum EdgeStyle As Integer
      RaisedInner = &H1
      SunkenInner = &H2
      RaisedOuter = &H4
      SunkenOuter = &H8
      Bump = (RaisedOuter Or SunkenInner) '&H6, use in DrawThemeEdge for mouse hovers
      Etched = (RaisedInner Or SunkenOuter) ' &H9, use in DrawThemeEdge for mouse down
    End Enum

  End Class

End Namespace
