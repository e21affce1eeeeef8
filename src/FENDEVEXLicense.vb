''' <summary>
''' Four named values numbered 0 to 3, so they compare in declared order.
''' </summary>
Public Enum FENDEVEXLicense
    FENDEVEXViewer = 0
    FENDEVEXBasic = 1
    FENDEVEXAdvanced = 2
    FENDEVEXPro = 3
End Enum
