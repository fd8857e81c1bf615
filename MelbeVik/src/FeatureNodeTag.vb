''' <summary>
''' Holds a drive feature together with a flag marking it as missing.
''' </summary>
Friend Class FeatureNodeTag
    Public Feature As PartInformation.DriveFeature
    Public IsMissing As Boolean
End Class
