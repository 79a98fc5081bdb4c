''' <summary>
''' Index of a state in PrConst.bundesLand.
''' </summary>
Friend Enum BundeslandIndex
    Thueringen = 17
End Enum
