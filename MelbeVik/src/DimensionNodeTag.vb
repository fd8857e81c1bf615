''' <summary>
''' Holds a drive dimension together with a flag marking it as missing.
''' </summary>
Friend Class DimensionNodeTag
    Public Dimension As PartInformation.DriveDimension
    Public IsMissing As Boolean
End Class
