''' <summary>
''' Four rebate data file kinds, numbered 1 to 4.
''' </summary>
Public Enum RebateDataFileEnum
    AbbottEBT = 1
    AbbottPaperPelriRen = 2
    AbbottPaperZendadex = 3
    NestlesEBT = 4
End Enum
