' Holds one privilege's point-of-sale permission modes as properties and wraps the database
' privilege record that supplies its ID, access ID and name. Every property marked with
' PermissionEntryAttribute counts as a permission. Reflection collects these into a name-to-mode
' dictionary that drives cloning, copying, ToString and saving, and loading pushes stored rows
' back in by property name. The shared checks turn a PermissionEnum member into a property name
' with ToString, so an enum member resolves only if it has exactly its property's name. Callers
' either test a mode with HasPermission or CanGetPermission, or call GetPermission, which may show
' a manager authorization dialog.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.CompilerServices

Public Class PermissionSet
    Implements INotifyPropertyChanged

#Region "Class"
    ''' <summary>
    ''' Marker attribute: only public instance properties carrying it take part in GetValues,
    ''' SetValues and both instance GetValue and SetValue, and therefore in saving, loading, cloning
    ''' and ToString. Its DisplayName is stored but never read here; GetPermissionDisplayName uses
    ''' the separate DisplayNameAttribute instead.
    ''' </summary>
    Public Class PermissionEntryAttribute
        Inherits Attribute

        Private _DisplayName As String

        Public ReadOnly Property DisplayName As String
            Get
                Return _DisplayName
            End Get
        End Property

        Public Sub New(strDisplayName As String)
            _DisplayName = strDisplayName
        End Sub

    End Class
#End Region

#Region "Declarations"
    ''' <summary>
    ''' The database privilege record this set wraps. PrivilegeID, AccessID and Name read and write
    ''' straight through it, while the permission modes live in the fields below and reach the
    ''' database only through Save.
    ''' </summary>
    Private ReadOnly m_pPrivilege As DbPcsxPrivilege
#End Region

#Region "Properties"
    ''' <summary>
    ''' Browsable(False) keeps the record's identifiers out of property grids, which list the
    ''' permission properties using their DisplayName, Description and DefaultValue attributes.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property PrivilegeID As Guid
        Get
            Return m_pPrivilege.PrivilegeID
        End Get
    End Property

    <Browsable(False)>
    Public Property AccessID As Long?
        Get
            Dim decAccessID As Decimal? = m_pPrivilege.AccessID
            ' The record stores a nullable Decimal. Nothing stays Nothing; otherwise
            ' Convert.ToInt64 rounds to the nearest whole number with halves going to even, so 2.5
            ' becomes 2, and it throws OverflowException outside the Long range.
            Return If(decAccessID Is Nothing, New Long?, Convert.ToInt64(decAccessID.Value))
        End Get
        Set(ByVal value As Long?)
            ' Every Long fits in a Decimal exactly, so the setter loses nothing.
            m_pPrivilege.AccessID = If(value Is Nothing, New Decimal?, New Decimal?(value.Value))
        End Set
    End Property

    ''' <summary>
    ''' Name maps to the record's AccessDescription and, unlike the permission properties, raises no
    ''' PropertyChanged.
    ''' </summary>
    Public Property Name As String
        Get
            Return m_pPrivilege.AccessDescription
        End Get
        Set(value As String)
            m_pPrivilege.AccessDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Each permission follows the same pattern: a backing field whose initializer matches its
    ''' DefaultValue attribute, a PermissionEntry marker so reflection finds it, and a setter that
    ''' notifies only on a real change. The property name is the key saved as PermissionName and
    ''' looked up from PermissionEnum.
    ''' </summary>
    Private m_pmAllowManagerDiscounts As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Restricted Discounts")> _
    <DisplayName("Restricted Discounts")> _
    <Description("Allows the operator to use the restricted discount types.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowManagerDiscounts As PermissionModeEnum
        Get
            Return m_pmAllowManagerDiscounts
        End Get
        Set(value As PermissionModeEnum)
            ' Object.Equals compares the two boxed enum values by value, so assigning the current
            ' mode again raises no event.
            If Not Object.Equals(m_pmAllowManagerDiscounts, value) Then
                m_pmAllowManagerDiscounts = value
                ' CallerMemberName makes OnPropertyChanged report "AllowManagerDiscounts" here
                ' without passing the name.
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to RequireManager, so a set with no stored row for this name keeps asking for
    ''' manager authorization.
    ''' </summary>
    Private m_pmAllowRefunds As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Refunds")> _
    <DisplayName("Refunds")> _
    <Description("Allows the operator to refund sale rows.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowRefunds As PermissionModeEnum
        Get
            Return m_pmAllowRefunds
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowRefunds, value) Then
                m_pmAllowRefunds = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts as Granted, unlike the two permissions above.
    ''' </summary>
    Private m_pmAllowMarkdowns As PermissionModeEnum = PermissionModeEnum.Granted
    <PermissionEntry("Markdowns")> _
    <DisplayName("Markdowns")> _
    <Description("Allows the operator to mark down sale rows.")> _
    <DefaultValue(PermissionModeEnum.Granted)> _
    Public Property AllowMarkdowns As PermissionModeEnum
        Get
            Return m_pmAllowMarkdowns
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowMarkdowns, value) Then
                m_pmAllowMarkdowns = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowCashDrawer As PermissionModeEnum = PermissionModeEnum.Granted
    <PermissionEntry("Cash Drawer")> _
    <DisplayName("Cash Drawer")> _
    <Description("Allows the operator to open the cash drawer without a sale (No Sale).")> _
    <DefaultValue(PermissionModeEnum.Granted)> _
    Public Property AllowCashDrawer As PermissionModeEnum
        Get
            Return m_pmAllowCashDrawer
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowCashDrawer, value) Then
                m_pmAllowCashDrawer = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowNegativeSales As PermissionModeEnum = PermissionModeEnum.Granted
    <PermissionEntry("Negative Sales")> _
    <DisplayName("Negative Sales")> _
    <Description("Allows the operator to perform negative sales (direct cash refunds).")> _
    <DefaultValue(PermissionModeEnum.Granted)> _
    Public Property AllowNegativeSales As PermissionModeEnum
        Get
            Return m_pmAllowNegativeSales
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowNegativeSales, value) Then
                m_pmAllowNegativeSales = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowSafeDrop As PermissionModeEnum = PermissionModeEnum.Granted
    <PermissionEntry("Safe Drop")> _
    <DisplayName("Safe Drop")> _
    <Description("Allows the operator to perform safe drops.")> _
    <DefaultValue(PermissionModeEnum.Granted)> _
    Public Property AllowSafeDrop As PermissionModeEnum
        Get
            Return m_pmAllowSafeDrop
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowSafeDrop, value) Then
                m_pmAllowSafeDrop = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowProductEdit As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Product Edit")> _
    <DisplayName("Product Edit")> _
    <Description("Allows the operator to edit products.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowProductEdit As PermissionModeEnum
        Get
            Return m_pmAllowProductEdit
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowProductEdit, value) Then
                m_pmAllowProductEdit = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowLabelPrint As PermissionModeEnum = PermissionModeEnum.Granted
    <PermissionEntry("Label Print")> _
    <DisplayName("Label Print")> _
    <Description("Allows the operator to print labels from the ""Search"" popup.")> _
    <DefaultValue(PermissionModeEnum.Granted)> _
    Public Property AllowLabelPrint As PermissionModeEnum
        Get
            Return m_pmAllowLabelPrint
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowLabelPrint, value) Then
                m_pmAllowLabelPrint = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowCashAdjustment As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Cash Adjustment")> _
    <DisplayName("Cash Adjustment")> _
    <Description("Allows the operator to adjust the cash level in the cash drawer.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowCashAdjustment As PermissionModeEnum
        Get
            Return m_pmAllowCashAdjustment
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowCashAdjustment, value) Then
                m_pmAllowCashAdjustment = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowReprintReceipt As PermissionModeEnum = PermissionModeEnum.Granted
    <PermissionEntry("Reprint Receipt")> _
    <DisplayName("Reprint Receipt")> _
    <Description("Allows the operator to reprint receipts from past sales.")> _
    <DefaultValue(PermissionModeEnum.Granted)> _
    Public Property AllowReprintReceipt As PermissionModeEnum
        Get
            Return m_pmAllowReprintReceipt
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowReprintReceipt, value) Then
                m_pmAllowReprintReceipt = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowChangePrice As PermissionModeEnum = PermissionModeEnum.Granted
    <PermissionEntry("Change Price")> _
    <DisplayName("Change Price")> _
    <Description("Allows the operator to change the price when weighing a product.")> _
    <DefaultValue(PermissionModeEnum.Granted)> _
    Public Property AllowChangePrice As PermissionModeEnum
        Get
            Return m_pmAllowChangePrice
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowChangePrice, value) Then
                m_pmAllowChangePrice = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowCustomTare As PermissionModeEnum = PermissionModeEnum.Granted
    <PermissionEntry("Custom Tare")> _
    <DisplayName("Custom Tare")> _
    <Description("Allows the operator to specify a custom tare when weighing a product.")> _
    <DefaultValue(PermissionModeEnum.Granted)> _
    Public Property AllowCustomTare As PermissionModeEnum
        Get
            Return m_pmAllowCustomTare
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowCustomTare, value) Then
                m_pmAllowCustomTare = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowStockAdjust As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Stock Adjust")> _
    <DisplayName("Stock Adjust")> _
    <Description("Allows the operator to adjust stock levels from the POS.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowStockAdjust As PermissionModeEnum
        Get
            Return m_pmAllowStockAdjust
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowStockAdjust, value) Then
                m_pmAllowStockAdjust = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowStocktake As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Stocktake")> _
    <DisplayName("Stocktake")> _
    <Description("Allows the operator to perform a stocktake from the POS.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowStocktake As PermissionModeEnum
        Get
            Return m_pmAllowStocktake
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowStocktake, value) Then
                m_pmAllowStocktake = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowWastage As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Wastage")> _
    <DisplayName("Wastage")> _
    <Description("Allows the operator to send stock to wastage.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowWastage As PermissionModeEnum
        Get
            Return m_pmAllowWastage
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowWastage, value) Then
                m_pmAllowWastage = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowSaleStatistics As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Sale Statistics")> _
    <DisplayName("Sale Statistics")> _
    <Description("Allows the operator to see sale statistics from the POS.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowSaleStatistics As PermissionModeEnum
        Get
            Return m_pmAllowSaleStatistics
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowSaleStatistics, value) Then
                m_pmAllowSaleStatistics = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The only permission whose default is NotAccessible, so a fresh set's ToString lists every
    ''' other permission except this one.
    ''' </summary>
    Private m_pmAllowAdjustStartShift As PermissionModeEnum = PermissionModeEnum.NotAccessible
    <PermissionEntry("Adjust Start Shift")> _
    <DisplayName("Adjust Start Shift")> _
    <Description("Allows the operator to adjust the starting cash float for the current shift.")> _
    <DefaultValue(PermissionModeEnum.NotAccessible)> _
    Public Property AllowAdjustStartShift As PermissionModeEnum
        Get
            Return m_pmAllowAdjustStartShift
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowAdjustStartShift, value) Then
                m_pmAllowAdjustStartShift = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private m_pmAllowRefundSale As PermissionModeEnum = PermissionModeEnum.RequireManager
    <PermissionEntry("Refund Sale")> _
    <DisplayName("Refund Sale")> _
    <Description("Allows the operator to create a full refund sale from an existing sale. Used as a ""void sale"" function.")> _
    <DefaultValue(PermissionModeEnum.RequireManager)> _
    Public Property AllowRefundSale As PermissionModeEnum
        Get
            Return m_pmAllowRefundSale
        End Get
        Set(value As PermissionModeEnum)
            If Not Object.Equals(m_pmAllowRefundSale, value) Then
                m_pmAllowRefundSale = value
                OnPropertyChanged()
            End If
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Builds a blank set around a new privilege record with an empty name, access ID 1 and all
    ''' access flags set; its permissions start at the field defaults.
    ''' </summary>
    Public Sub New()
        m_pPrivilege = New DbPcsxPrivilege With {
            .AccessDescription = String.Empty,
            .AccessID = 1,
            .AccessInsert = True,
            .AccessUpdate = True,
            .AccessDelete = True,
            .AccessView = True,
            .AccessIsActive = True
        }
    End Sub

    ''' <summary>
    ''' Wraps an already loaded record; Clone, Load and LoadByPrivilegeID use it and then overwrite
    ''' the default modes.
    ''' </summary>
    Private Sub New(pPrivilege As DbPcsxPrivilege)
        m_pPrivilege = pPrivilege
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' The clone is built around this set's own privilege record rather than a new one. It then
    ''' receives every permission mode through SetValues, so its modes match even where they differ
    ''' from the defaults.
    ''' </summary>
    Public Function Clone() As PermissionSet
        Dim pspsClone As New PermissionSet(m_pPrivilege)
        pspsClone.SetValues(GetValues())
        Return pspsClone
    End Function

    ''' <summary>
    ''' Copies only the permission modes, through the setters, so PropertyChanged fires for each
    ''' mode that changes; the privilege record, name and access ID are left alone. Passing Nothing
    ''' throws.
    ''' </summary>
    Public Sub CopyFrom(psPermissionSet As PermissionSet)
        SetValues(psPermissionSet.GetValues())
    End Sub

    ''' <summary>
    ''' With CallerMemberName, a call from a setter sends that property's name, so listeners refresh
    ''' only that property.
    ''' </summary>
    Private Sub OnPropertyChanged(<CallerMemberName> Optional strPropertyName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Maps each marked property name to its current mode, e.g. "AllowRefunds" to RequireManager on
    ''' a fresh set. Unmarked properties such as Name and AccessID are skipped. The dictionary order
    ''' follows whatever order reflection returns.
    ''' </summary>
    Private Function GetValues() As Dictionary(Of String, PermissionModeEnum)
        Dim dicValues As New Dictionary(Of String, PermissionModeEnum)
        For Each pProperty As PropertyInfo In GetType(PermissionSet).GetProperties(BindingFlags.Instance Or BindingFlags.Public)
            If Attribute.IsDefined(pProperty, GetType(PermissionEntryAttribute)) Then
                dicValues.Add(pProperty.Name, pProperty.GetValue(Me))
            End If
        Next

        Return dicValues
    End Function

    ''' <summary>
    ''' Looks up each incoming name among the marked properties and assigns it through its setter.
    ''' Names with no matching property are ignored, and properties absent from the dictionary keep
    ''' their current mode, so a partial dictionary gives a partial update.
    ''' </summary>
    Private Sub SetValues(dicPermissions As Dictionary(Of String, PermissionModeEnum))
        Dim dicMyProperties As New Dictionary(Of String, PropertyInfo)
        For Each pProperty As PropertyInfo In GetType(PermissionSet).GetProperties(BindingFlags.Instance Or BindingFlags.Public)
            If Attribute.IsDefined(pProperty, GetType(PermissionEntryAttribute)) Then
                dicMyProperties.Add(pProperty.Name, pProperty)
            End If
        Next

        For Each kvpPermission As KeyValuePair(Of String, PermissionModeEnum) In dicPermissions
            If dicMyProperties.ContainsKey(kvpPermission.Key) Then
                dicMyProperties(kvpPermission.Key).SetValue(Me, kvpPermission.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads a mode by property name and falls back to pmDefault when no public instance property
    ''' has that exact, case-sensitive name or the property is unmarked. For example, "Name" gives
    ''' pmDefault because Name lacks PermissionEntry.
    ''' </summary>
    Private Function GetValue(strName As String, pmDefault As PermissionModeEnum) As PermissionModeEnum
        Dim pProperty As PropertyInfo = GetType(PermissionSet).GetProperty(strName, BindingFlags.Instance Or BindingFlags.Public)
        If pProperty IsNot Nothing AndAlso Attribute.IsDefined(pProperty, GetType(PermissionEntryAttribute)) Then
            Return pProperty.GetValue(Me)
        Else
            Return pmDefault
        End If
    End Function

    ''' <summary>
    ''' Silently skips unknown or unmarked names, so stored rows whose PermissionName matches no
    ''' property are dropped on load instead of failing.
    ''' </summary>
    Private Sub SetValue(strName As String, pmValue As PermissionModeEnum)
        Dim pProperty As PropertyInfo = GetType(PermissionSet).GetProperty(strName, BindingFlags.Instance Or BindingFlags.Public)
        If pProperty IsNot Nothing AndAlso Attribute.IsDefined(pProperty, GetType(PermissionEntryAttribute)) Then
            pProperty.SetValue(Me, pmValue)
        End If
    End Sub

    ''' <summary>
    ''' Turns the enum member into its name and reads that property. When psPermissionSet is
    ''' Nothing, the null-conditional yields Nothing and If substitutes pmDefault, so every check
    ''' below treats a Nothing set as RequireManager.
    ''' </summary>
    Private Shared Function GetValue(pPermission As PermissionEnum, pmDefault As PermissionModeEnum, psPermissionSet As PermissionSet) As PermissionModeEnum
        Return If(psPermissionSet?.GetValue(pPermission.ToString(), pmDefault), pmDefault)
    End Function

    ''' <summary>
    ''' Lists property names, not display names, of every permission that is not NotAccessible,
    ''' including RequireManager ones. A set named "Cashier" with only AllowRefunds and AllowWastage
    ''' accessible gives "Cashier (AllowRefunds, AllowWastage)"; with none it gives "Cashier (No
    ''' permissions)".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim lstGranted As New List(Of String)
        For Each kvpPermission As KeyValuePair(Of String, PermissionModeEnum) In GetValues()
            If kvpPermission.Value <> PermissionModeEnum.NotAccessible Then
                lstGranted.Add(kvpPermission.Key)
            End If
        Next

        Return Name & If(lstGranted.Count > 0, " (" & String.Join(", ", lstGranted) & ")", " (No permissions)")
    End Function

    ''' <summary>
    ''' Saves the privilege record first, then loads and writes permission rows under its
    ''' PrivilegeID. Existing rows are matched by PermissionName and updated, and missing ones are
    ''' appended. Rows whose names match no property stay in the list unchanged and are passed to
    ''' Save with the rest.
    ''' </summary>
    Public Sub Save(scConnection As SqlClient.SqlConnection)
        m_pPrivilege.Save(scConnection, Nothing)
        Dim lstPosPermissions As List(Of DbPcsPosPermission) = DbPcsPosPermission.LoadByPrivilegeID(m_pPrivilege.PrivilegeID, scConnection, Nothing)
        Dim pppNext As DbPcsPosPermission = Nothing

        For Each kvpPermission As KeyValuePair(Of String, PermissionModeEnum) In GetValues()
            pppNext = lstPosPermissions.FirstOrDefault(Function(pp) pp.PermissionName = kvpPermission.Key)
            If pppNext Is Nothing Then
                pppNext = New DbPcsPosPermission With {
                    .PrivilegeID = m_pPrivilege.PrivilegeID,
                    .PermissionName = kvpPermission.Key
                }
                lstPosPermissions.Add(pppNext)
            End If
            ' PermissionGranted is True only for Granted, while PermissionMode keeps the full
            ' mode; loading prefers PermissionMode and uses PermissionGranted only when the mode
            ' is Nothing.
            pppNext.PermissionGranted = kvpPermission.Value = PermissionModeEnum.Granted
            pppNext.PermissionMode = kvpPermission.Value
        Next

        DbPcsPosPermission.Save(lstPosPermissions, scConnection, Nothing)
    End Sub

    ''' <summary>
    ''' True only for Granted; RequireManager, NotAccessible and a Nothing set all give False
    ''' without prompting.
    ''' </summary>
    Public Shared Function HasPermission(pPermission As PermissionEnum, psPermissionSet As PermissionSet) As Boolean
        Return GetValue(pPermission, PermissionModeEnum.RequireManager, psPermissionSet) = PermissionModeEnum.Granted
    End Function

    ''' <summary>
    ''' True when the permission is Granted or can be unlocked by a manager; a Nothing set falls
    ''' back to RequireManager and so gives True.
    ''' </summary>
    Public Shared Function CanGetPermission(pPermission As PermissionEnum, psPermissionSet As PermissionSet) As Boolean
        Dim pmMode As PermissionModeEnum = GetValue(pPermission, PermissionModeEnum.RequireManager, psPermissionSet)
        Return pmMode = PermissionModeEnum.Granted OrElse pmMode = PermissionModeEnum.RequireManager
    End Function

    ''' <summary>
    ''' NotAccessible returns False, and Granted returns True without any UI. RequireManager shows a
    ''' modal authorization dialog owned by fOWner, and only a result of OK grants the permission.
    ''' Any other mode value returns False.
    ''' </summary>
    Public Shared Function GetPermission(fOWner As IWin32Window, pPermission As PermissionEnum, psPermissionSet As PermissionSet) As Boolean
        Dim pmMode As PermissionModeEnum = GetValue(pPermission, PermissionModeEnum.RequireManager, psPermissionSet)

        Select Case pmMode
            Case PermissionModeEnum.NotAccessible
                Return False
            Case PermissionModeEnum.Granted
                Return True
            Case PermissionModeEnum.RequireManager
                ' The Using block disposes the dialog once ShowDialog returns, whether or not it
                ' was approved.
                Using frmOperatorAuthorize As New frmPopupOperatorAuthorize
                    frmOperatorAuthorize.RequiredPermission = pPermission
                    Return frmOperatorAuthorize.ShowDialog(fOWner) = DialogResult.OK
                End Using
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Finds the property named after the enum member and returns its DisplayName attribute;
    ''' AllowSafeDrop gives "Safe Drop". A member with no such property, or a property without
    ''' DisplayName, gives "Unknown".
    ''' </summary>
    Public Shared Function GetPermissionDisplayName(pPermission As PermissionEnum) As String
        Dim pProperty As PropertyInfo = GetType(PermissionSet).GetProperty(pPermission.ToString(), BindingFlags.Instance Or BindingFlags.Public)
        If pProperty IsNot Nothing Then
            Dim daDisplayName As DisplayNameAttribute = pProperty.GetCustomAttribute(Of DisplayNameAttribute)()
            If daDisplayName IsNot Nothing Then
                Return daDisplayName.DisplayName
            End If
        End If

        Return "Unknown"
    End Function

    ''' <summary>
    ''' Creates one set per active privilege, keyed by PrivilegeID, then applies each stored row to
    ''' its owning set. Rows for privileges not in the dictionary are skipped, and permissions with
    ''' no row keep their field defaults. A repeated PrivilegeID would make Dictionary.Add throw.
    ''' </summary>
    Public Shared Function Load(scConnection As SqlClient.SqlConnection) As List(Of PermissionSet)
        Dim dicPermissions As New Dictionary(Of Guid, PermissionSet)
        For Each pPrivilege As DbPcsxPrivilege In DbPcsxPrivilege.LoadAllActive(scConnection, Nothing)
            dicPermissions.Add(pPrivilege.PrivilegeID, New PermissionSet(pPrivilege))
        Next

        For Each pp As DbPcsPosPermission In DbPcsPosPermission.LoadAll(scConnection, Nothing)
            If dicPermissions.ContainsKey(pp.PrivilegeID) Then
                ' A row's PermissionMode is used when present; otherwise PermissionGranted True
                ' maps to Granted and False to RequireManager, so such a row never yields
                ' NotAccessible.
                dicPermissions(pp.PrivilegeID).SetValue(pp.PermissionName, If(pp.PermissionMode, If(pp.PermissionGranted, PermissionModeEnum.Granted, PermissionModeEnum.RequireManager)))
            End If
        Next

        Return dicPermissions.Values.ToList
    End Function

    ''' <summary>
    ''' Returns a new blank set with its own new privilege record, not Nothing, when the privilege
    ''' is not found.
    ''' </summary>
    Public Shared Function LoadByPrivilegeID(scConnection As SqlClient.SqlConnection, gPrivilegeID As Guid) As PermissionSet
        Dim pPrivilege As DbPcsxPrivilege = DbPcsxPrivilege.LoadByID(gPrivilegeID, scConnection, Nothing)
        If pPrivilege Is Nothing Then
            Return New PermissionSet
        End If

        Dim pspsLoaded As New PermissionSet(pPrivilege)
        For Each pp As DbPcsPosPermission In DbPcsPosPermission.LoadByPrivilegeID(gPrivilegeID, scConnection, Nothing)
            pspsLoaded.SetValue(pp.PermissionName, If(pp.PermissionMode, If(pp.PermissionGranted, PermissionModeEnum.Granted, PermissionModeEnum.RequireManager)))
        Next

        Return pspsLoaded
    End Function
#End Region

#Region "Interface implementations"
    ''' <summary>
    ''' Raised only from the permission setters through OnPropertyChanged.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region
End Class
