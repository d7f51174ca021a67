' Dashboard navigation groups; Home is 1 and the rest follow, so Finance is 2 and Vendor is 3.
Imports Tormevo.Framework.Attributes
Public Enum NavDashboardGroupEnum
    Home = 1
    Finance
    Vendor
End Enum
