Imports System.Data.SqlClient
Imports Tormevo.WebServices.Web.FormProcessor.WebServices
Imports Tormevo.Web.Business.Model.ReportData
Imports Tormevo.Web.Common.Services.CompressionService


''' <summary>
'''  Partial class definition for Vendor High Risk Analyzer
'''  This is responsible for taking all the results from the 
'''  vendor transactions stored procedures and calculating
'''  High risk scores/compiling nightmare files etc
''' </summary>
''' <remarks></remarks>
Partial Public NotInheritable Class VendorHighRiskAnalyzer


    ''' <summary>
    ''' Calculate High percent of geographic areas with Food Instrument
    ''' </summary>
    ''' <param name="FoodInstrumentGeographicSales">the FI summaries</param>
    ''' <returns>a dictionary of vendors and their high percent of geographic areas score</returns>
    ''' <remarks></remarks>
    Private Overloads Shared Function CalculateHighPercentOfGeographicAreasWICBusinessScore( _
      ByVal FoodInstrumentGeographicSales As IEnumerable(Of FoodInstrumentSummary) _
    ) As IDictionary(Of Nullable(Of Integer), Nullable(Of Double))


        'Then step through the efsp by vendor and count everything
        Dim totalFiSalesByCounty = From fiq In FoodInstrumentGeographicSales _
                                   Group fiq _
                                      By fiq.VendorID, fiq.CountyID _
                                      Into g = Group _
                                   Select VendorID, _
                                          CountyID, _
                                          Part = g.Sum(Function(m) m.Part), _
                                          Weight = g.Sum(Function(m) m.Weight)

        ' Totals every vendor's Part within each county, so each county total is the
        ' denominator for the shares of the vendors selling there.
        Dim totalFiSalesPerCounty = From fiq In totalFiSalesByCounty _
                                    Group fiq _
                                        By fiq.CountyID _
                                    Into g = Group _
                                     Select CountyID, _
                                            Total = g.Sum(Function(m) m.Part)
        'Get assistance entity group part for every grouped
        'By CountyID and VendorID
        Dim vendorShareOfCountySales = From v In totalFiSalesByCounty _
                               Join pg In totalFiSalesPerCounty _
                                  On v.CountyID Equals pg.CountyID _
                               Where pg.Total <> 0 _
                               Group v, pg _
                                  By v.VendorID _
                                  Into g = Group _
                               Select VendorID, _
                                      Part = g.Sum(Function(m) m.v.Part) / g.Sum(Function(m) m.pg.Total)

        ' Each vendor's score is the sum of its Parts over the sum of its counties' totals,
        ' not an average of per-county shares. For example, 30 of 100 in one county and 10 of
        ' 50 in another gives 40/150, about 0.267. Keys are unique because the rows are
        ' grouped by VendorID. A vendor whose counties all total zero is filtered out above,
        ' so it has no entry here.
        Return vendorShareOfCountySales.ToDictionary(Of Nullable(Of Integer), Nullable(Of Double))( _
          Function(m) m.VendorID, _
          Function(m) m.Part _
        )

    End Function

End Class
