Imports System.Runtime.Serialization

''' <summary>
''' A POCO class for SystemConfiguration
''' </summary>
''' <remarks>Regression</remarks>
<Serializable()> Public Class SystemConfigurationPOCO
    Inherits ModelBase


    ''' <summary>Value depending on the key requested in XML format.</summary>
    <DataMember()> Public Property Data As String

End Class
