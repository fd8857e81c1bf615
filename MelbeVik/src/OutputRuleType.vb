''' <summary>
''' Bit-flag rule kinds combinable with Or; All sets every flag, which equals 31.
''' </summary>
Public Class OutputRuleType

    Public Enum RuleType

        None = 0
        FileNames = 1
        Configurations = 2
        CustomProperties = 4
        Dimensions = 8
        Features = 16
        All = FileNames Or Configurations Or CustomProperties Or Dimensions Or Features

    End Enum
End Class
