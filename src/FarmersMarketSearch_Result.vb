''' <summary>
''' A result row of the FarmersMarketSearch store function (VendorContext): a farmer and market
''' that match the search by farmer name, market name and season.
''' </summary>
Public Class FarmersMarketSearch_Result
End Class
