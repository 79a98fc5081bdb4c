''' <summary>
''' Rows of the value array buf_tw (1 to 8 the pension values, 9 to 11 Beihilfe, 16 jubilee,
''' 18 and 19 the values at the second interest rate). As vektorart of vmf.getRui, AR to ARHZV
''' select the rows 1 to 4 of buf_vek.
''' </summary>
Friend Enum tariftypes
    AR = 1
    ARH = 2
    ARHNV = 3
    ARHZV = 4
    ARHTOD = 5
    ARHNV_TOD = 6
    ARHZV_TOD = 7
    ARBUV = 8
    BEIH = 9
    BEIHC = 10
    BEIHZ = 11
    JUB = 16
    REDV_K = 18
    REDVUV_K = 19
End Enum
