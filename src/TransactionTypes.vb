Imports System.Runtime.Serialization
Imports Tormevo.Framework

#Region "Inventory Control Enums"

''' <summary>
''' The enum (byte type) for transaction types, which are recorded in the Transaction table.
''' The legacy transaction types (below Issue_Debit) are recorded in state_accounting; see AINV_BT_code in output file for conversion.
''' </summary>
<DataContract>
Public Enum TransactionTypes As Byte
    ''' <summary>
    ''' Byte-backed. Values 1 to 6 are explicit, and 0 is not a transaction type.
    ''' </summary>
    <EnumMember>
    Issued = 1
    <EnumMember>
    Reserved = 2
    <EnumMember>
    Available = 3
    <EnumMember>
    TransferedOut = 4
    <EnumMember>
    Deactivated = 5
    <EnumMember>
    Requested = 6

    ''' <summary>
    ''' Issue_Debit takes 7 after Requested = 6, and each later member adds 1, up to
    ''' Reservation_Cancelled = 23. Each debit is odd and its credit is the next even number.
    ''' The values are stored, so add new members only at the end.
    ''' </summary>
    <EnumMember>
    Issue_Debit
    <EnumMember>
    Issue_Credit
    <EnumMember>
    Maintenance_Debit
    <EnumMember>
    Maintenance_Credit
    <EnumMember>
    Ordered_Debit
    <EnumMember>
    Ordered_Credit
    <EnumMember>
    ReceivedAtDock_Debit
    <EnumMember>
    ReceivedAtDock_Credit
    <EnumMember>
    Inventory_Debit
    <EnumMember>
    Inventory_Credit
    <EnumMember>
    Transfer_Debit
    <EnumMember>
    Transfer_Credit
    <EnumMember>
    Deactivate_Debit
    <EnumMember>
    Deactivate_Credit

    ' These represent a New Transaction State
    <EnumMember>
    OrderShipped_Debit
    <EnumMember>
    OrderShipped_Credit
    <EnumMember>
    Reservation_Cancelled

End Enum

#End Region
