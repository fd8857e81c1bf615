' Shared SolidWorks helpers: loading an embedded feature icon as a 32-bit image, listing a model's
' feature names, trimming a component segment from a dimension name, and collecting the current
' selection. The feature walks return plain strings, skip reference and pattern-instance entries
' and step into mate groups. Each COM feature object is released after the next one has been
' fetched. Selection filtering asks a caller-supplied lookup whether a face's feature is known and
' releases what it gets back.
Imports System.Collections.Generic
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Provides common functions for working with SolidWorks.
''' </summary>
Public Class SolidWorksHelper

  ''' <summary>
  ''' Looks for a PNG resource first and then a BMP in the assembly that holds DrivePart, and
  ''' returns Nothing if neither exists. A returned image belongs to the caller, who must dispose
  ''' it.
  ''' </summary>
  Friend Shared Function GetFeatureImage(ByVal featureTypeName As String) As System.Drawing.Image
    Dim imageResourceName As String = String.Format("FeatureDef_{0}", featureTypeName)
    Dim pngResource As String = String.Format("QuadeFen.SolidWorks.{0}.png", imageResourceName)
    Dim bmpResource As String = String.Format("QuadeFen.SolidWorks.{0}.bmp", imageResourceName)
    Dim resourceAssembly As System.Reflection.Assembly = GetType(MelbeVik.PartInformation.DrivePart).Assembly
    Dim resourceStream As Stream = resourceAssembly.GetManifestResourceStream(pngResource)
    If resourceStream Is Nothing Then
      resourceStream = resourceAssembly.GetManifestResourceStream(bmpResource)
      If resourceStream Is Nothing Then
        Return Nothing
      End If
    End If

    ' GDI+ needs the source stream to stay open for as long as an image loaded from it is alive,
    ' so both branches below copy the image before the Using block disposes the stream.
    Dim featureImage As Drawing.Image = Drawing.Image.FromStream(resourceStream)
    Using resourceStream
      ' When there is no alpha channel, the image is redrawn onto a 32bpp ARGB bitmap with white
      ' keyed out. A 16x16 BMP with a white background comes back as a 16x16 ARGB image whose
      ' white pixels are transparent.
      If (featureImage.PixelFormat And Drawing.Imaging.PixelFormat.Alpha) = 0 Then
        Dim newImage As Drawing.Bitmap = New Drawing.Bitmap(featureImage.Width, featureImage.Height, Drawing.Imaging.PixelFormat.Format32bppArgb)

        Using iAttr As New System.Drawing.Imaging.ImageAttributes
          iAttr.SetColorKey(Color.White, Color.White, Drawing.Imaging.ColorAdjustType.Default)
          Using g As Drawing.Graphics = Drawing.Graphics.FromImage(newImage)
            Dim r As New Rectangle(0, 0, featureImage.Width, featureImage.Height)
            g.DrawImage(featureImage, r, 0, 0, featureImage.Width, featureImage.Height, GraphicsUnit.Pixel, iAttr)
          End Using
        End Using
        featureImage.Dispose()
        featureImage = newImage
      Else
        ' An image that already has alpha is still copied, so that the result does not depend on
        ' the stream.
        Dim copiedImage As Drawing.Image = New Drawing.Bitmap(featureImage)
        featureImage.Dispose()
        featureImage = copiedImage
      End If
    End Using
    Return featureImage
  End Function

#Region " Feature Retrieval "

  ''' <summary>
  ''' Walks the top-level feature chain in tree order, and sorts only when a comparer is given. A
  ''' model with no features yields an empty array.
  ''' </summary>
  Friend Shared Function GetFeatureNames(ByVal model As ModelDoc2, ByVal sortComparer As System.Collections.Generic.IComparer(Of String)) As String()
    Dim featureCount As Integer = model.GetFeatureCount()
    If featureCount = 0 Then Return New String() {}
    ' The capacity is only a hint, because mate-group sub-features can push the list past the
    ' feature count.
    Dim featureNames As New List(Of String)(featureCount - 1)
    Dim currentFeature As Feature = model.IFirstFeature()
    While currentFeature IsNot Nothing
      If IsReference(currentFeature) = False AndAlso IsPatternInstance(currentFeature) = False Then
        featureNames.Add(currentFeature.Name)
      End If
      ' The mate group's own name has already been added above, so its mates follow it directly in
      ' the list.
      If IsMateGroup(currentFeature) Then
        GetSubFeatureNames(currentFeature, featureNames)
      End If
      ' The next feature is fetched from the current one before the current one is released,
      ' because the release would make it unusable.
      Dim nextFeature As Feature = currentFeature.IGetNextFeature()
      System.Runtime.InteropServices.Marshal.ReleaseComObject(currentFeature)
      currentFeature = nextFeature
    End While
    If sortComparer IsNot Nothing Then featureNames.Sort(sortComparer)
    Return featureNames.ToArray()
  End Function

  Private Shared Function IsReference(ByVal swFeature As Feature) As Boolean
    ' Matches the type name ordinally and is case-sensitive, as are the two checks that follow.
    If swFeature.GetTypeName2().Equals("Reference", System.StringComparison.Ordinal) = True Then
      Return True
    End If
    Return False
  End Function ' IsReference

  Private Shared Function IsPatternInstance(ByVal swFeature As Feature) As Boolean
    If swFeature.GetTypeName2().Equals("ReferencePattern", System.StringComparison.Ordinal) = True Then
      Return True
    End If
    Return False
  End Function

  Private Shared Function IsMateGroup(ByVal swFeature As Feature) As Boolean
    If swFeature.GetTypeName2().Equals("MateGroup", System.StringComparison.Ordinal) = True Then
      Return True
    End If

    Return False
  End Function ' IsMateGroup

  ''' <summary>
  ''' Appends every sub-feature name without filtering, and releases each sub-feature after reading
  ''' its successor.
  ''' </summary>
  Private Shared Sub GetSubFeatureNames(ByVal swFeature As Feature, ByVal names As IList(Of String))
    Dim subFeature As Feature = swFeature.IGetFirstSubFeature()
    While subFeature IsNot Nothing
      names.Add(subFeature.Name)

      Dim nextFeature As Feature = subFeature.IGetNextSubFeature()
      System.Runtime.InteropServices.Marshal.ReleaseComObject(subFeature)
      subFeature = nextFeature
    End While
  End Sub

#End Region ' Feature Retrieval

#Region " Dimension Names "

  ''' <summary>
  ''' Removes a component name from a SolidWorks "fully resolved" dimension name.
  ''' </summary>
  ''' <param name="dimensionName">A fully resolved dimension name.</param>
  ''' <param name="fileName">The file of the model containing the dimension.</param>
  ''' <returns>The dimension name without the component name.</returns>
  ''' <remarks>
  ''' Computes the sub-path of the fully resolved dimension name from the end of path string
  ''' to the end of model file name: in the given file name, find the end of file name without 
  ''' last extension and start from the end of that, subtract from the dimension name the last
  ''' index of point character, starting from the that index subtract the name of the model file 
  ''' length without extension.
  ''' </remarks>
  Public Shared Function RemoveComponentFromDimensionAddress(ByVal dimensionName As String, ByVal fileName As String) As String

    Dim dimensionNameLength As Integer = dimensionName.LastIndexOf("."c)
    If dimensionNameLength < 0 Then Return dimensionName

    ' With no slash or backslash, -1 + 1 gives 0, so the whole file name is measured.
    Dim modelFileNameStartIndex As Integer = fileName.LastIndexOfAny({"\"c, "/"c}) + 1
    Dim modelFileExtensionIndex As Integer = fileName.LastIndexOf("."c)
    ' A file name without a dot counts everything after the last slash or backslash.
    Dim modelFileNameLength As Integer = (If(modelFileExtensionIndex >= 0, modelFileExtensionIndex, fileName.Length)) - modelFileNameStartIndex
    ' The +1 covers the one separator character that precedes the file name inside the dimension
    ' name.
    Dim nameLength As Integer = dimensionNameLength - (modelFileNameLength + 1)

    ' A file name longer than the text before the dot would give a negative length, so the input
    ' is returned unchanged.
    If nameLength < 0 Then
      Return dimensionName
    Else
      Return dimensionName.Substring(0, nameLength)
    End If

  End Function

#End Region ' Dimension Names

#Region " Selection "

  ''' <summary>
  ''' Selection indices are 1-based, and -1 as the mark argument means no mark filter. A Nothing
  ''' selection manager gives an empty array. featureGetter maps a feature name to a Feature or
  ''' Nothing, and is called only for faces inside components.
  ''' </summary>
  Public Shared Function GetSelectedItems(ByVal selectionMgr As SelectionMgr, ByVal featureGetter As Func(Of String, Feature)) As SelectedSolidWorksObject()
    Dim ssoList = New List(Of SelectedSolidWorksObject)

    If selectionMgr Is Nothing Then
      Return New SelectedSolidWorksObject() {}
    End If

    Dim nSelCount As Integer = selectionMgr.GetSelectedObjectCount()

    For i As Integer = 1 To nSelCount
      Dim component As Component2 = Nothing

      Try
        component = selectionMgr.GetSelectedObjectsComponent3(i, -1)
        Dim selType As swSelectType_e = CType(selectionMgr.GetSelectedObjectType3(i, -1), swSelectType_e)

        ' Two numeric selection types are skipped outright.
        If selType = CType(76, swSelectType_e) Then
          Continue For
        ElseIf selType = CType(114, swSelectType_e) Then
          Continue For
        End If
        Dim selectedObject As Object = selectionMgr.GetSelectedObject6(i, -1)
        If selectedObject Is Nothing Then
          Continue For
        End If
        ' Without an owning component, the object is kept whatever its type. Within a component,
        ' only faces are kept, and only when featureGetter finds their feature.
        If component Is Nothing Then
          ssoList.Add(New SelectedSolidWorksObject(selType, selectedObject))
        Else
          Dim selectedFace = TryCast(selectedObject, Face)
          If selectedFace Is Nothing Then
            Continue For
          End If

          Dim faceFeature = selectedFace.IGetFeature()
          Dim derivedFeature = featureGetter.Invoke(faceFeature.Name)
          If derivedFeature IsNot Nothing Then
            ssoList.Add(New SelectedSolidWorksObject(selType, selectedObject))
            ' Only the lookup result's presence matters, so it is released at once.
            Runtime.InteropServices.Marshal.ReleaseComObject(derivedFeature)
          End If

          Runtime.InteropServices.Marshal.ReleaseComObject(faceFeature)
        End If
      Finally
        ' Continue For inside the Try still runs this Finally, so the component is released on
        ' every path, including exceptions.
        If component IsNot Nothing Then
          Runtime.InteropServices.Marshal.ReleaseComObject(component)
        End If
      End Try
    Next

    Return ssoList.ToArray()

  End Function

#End Region ' Selection

End Class ' SolidWorksHelper
