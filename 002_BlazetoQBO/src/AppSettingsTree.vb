' Declares the state of a Windows Forms settings window as a partial class. It holds lists typed
' by the QuickBooks Online data classes in Intuit.Ipp.Data, lists of helper records from
' AppClassHelper, selection indexes and Boolean flags. No methods appear here, so each field keeps
' its language default until other parts of the partial class assign it. Only currentEntity is
' created up front.
Imports BlazeAPIHelper
Imports Intuit.Ipp.Data
Imports QBOnlineHelper
Imports ZALROVIOEncryption

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

    'Component object was added by Visual Studio designer
    Private components As System.ComponentModel.IContainer

    'Settings Tree Form components

    'Panels for the different functions

    'Panel to allow Setting or clear BlazeEntities
    Friend WithEvents lblBillDate As Label

    ''' <summary>
    ''' These String fields start as Nothing, not as empty text, until something assigns them.
    ''' </summary>
    Private compName As String
    Private dbErrMessage As String
    Private origAppFolder As String
    Private qbFileInfoList As List(Of AppClassHelper.QBFileInfo)
    Private currentQBFileInfo As AppClassHelper.QBFileInfo
    Private initialQBFileInfo As AppClassHelper.QBFileInfo
    Private lbQBFileInfoLastIndex As Integer
    Private BlazeLocationList As List(Of String)
    Private dsnList As List(Of String)
    Private entitySettingsList As List(Of AppClassHelper.BlazeEntity)
    ''' <summary>
    ''' This field is created when the form instance is constructed, so it is already an object
    ''' before any code runs. initialEntity stays Nothing until it is assigned. Friend lets other
    ''' types in the same assembly read or replace it.
    ''' </summary>
    Friend currentEntity As New AppClassHelper.BlazeEntity
    Private initialEntity As AppClassHelper.BlazeEntity
    Private qboAllAccountList As List(Of Intuit.Ipp.Data.Account)
    ''' <summary>
    ''' Lists marked Friend are reachable from other types in the same assembly. Private lists are
    ''' reachable only from this class's partial declarations.
    ''' </summary>
    Friend qboAllServiceItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboCustomerList As List(Of Intuit.Ipp.Data.Customer)
    Private qboClassList As List(Of Intuit.Ipp.Data.[Class])
    Private qboDepartmentList As List(Of Intuit.Ipp.Data.Department)
    Friend qboTaxItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboTotalSalesOffsetItemList As List(Of Intuit.Ipp.Data.Item)
    Friend qboPaymentMethodList As List(Of Intuit.Ipp.Data.PaymentMethod)
    Friend qboDepositAccountList As List(Of Intuit.Ipp.Data.Account)
    Friend qboRefundItemList As List(Of Intuit.Ipp.Data.Item)
    Friend qboPaymentOffsetItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboCardFeesItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboDeliveryFeesItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboDiscountItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboReturnItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboRoundUpItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboBillAPAccountList As List(Of Intuit.Ipp.Data.Account)
    Private qboBillOverrideAccountList As List(Of Intuit.Ipp.Data.Account)
    Private qboBillExciseCOGSAccountList As List(Of Intuit.Ipp.Data.Account)
    Private qboBillFeesAccountList As List(Of Intuit.Ipp.Data.Account)
    Private qboDropClearingAccountList As List(Of Intuit.Ipp.Data.Account)
    Friend qboNonInventoryItemList As List(Of Intuit.Ipp.Data.Item)
    Friend qboInvAssetAccountList As List(Of Intuit.Ipp.Data.Account)
    Friend qboCOGSAccountList As List(Of Intuit.Ipp.Data.Account)
    Private qboAdjItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboTipsItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboDeliveryDiscountItemList As List(Of Intuit.Ipp.Data.Item)
    Private qboCashDropAccountList As List(Of Intuit.Ipp.Data.Account)
    Private BlazeCashDropXRefList As List(Of AppClassHelper.BlazeXref)
    Private qboInvAdjustAccountList As List(Of Intuit.Ipp.Data.Account)
    Private BlazeInvAdjustXRefList As List(Of AppClassHelper.BlazeXref)
    ''' <summary>
    ''' These indexes start at 0. If they are used as list positions, an unassigned value looks the
    ''' same as a selection of the first item.
    ''' </summary>
    Private BlazeCashDropToFromIdx As Integer
    Private qbCashDropAcctIdx As Integer
    Private BlazeInvAdjustReasonIdx As Integer
    Private qbInvAdjustReasonAcctIdx As Integer
    Private lbEntityLastIndex As Integer
    Private defaultSharedFolderPath As String
    Private BlazeDbMapIdx As Integer
    Private qbDbMapIdx As Integer
    ''' <summary>
    ''' These flags start False, so any check on them reads False until they are set.
    ''' </summary>
    Private dataChanged As Boolean
    Private initializing As Boolean
    Private changemode As Boolean
    Private IsShopKeyValid As Boolean
    ''' <summary>
    ''' This stays Nothing until assigned. The tracking Booleans below are separate fields that keep
    ''' their own values.
    ''' </summary>
    Private companyPreferences As Intuit.Ipp.Data.Preferences
    Private classTrackingEnabled As Boolean
    Private classTrackingByTxn As Boolean
    Private classTrackingByLine As Boolean
    Private departmentTrackingEnabled As Boolean
    Private departmentLabel As String
    Private companyInfo As Intuit.Ipp.Data.CompanyInfo
End Class
