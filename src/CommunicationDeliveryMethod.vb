''' <summary>
''' How an appointment communication is sent, matched against ctCommunicationDeliveryMethodID.
''' </summary>
Public Enum CommunicationDeliveryMethod
    Print = 1
    E_mail = 2
    Text = 3
End Enum
