' Toolbox entry for MultiPaneControl that creates the control already holding one MultiPanePage
' when it is dropped on a designer. CreateComponentsCore runs CreateControlWithOnePage inside a
' designer transaction, so both components are created as one undoable step.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Runtime.Serialization
Imports System.Security.Permissions

Namespace MultiPageContainer.MultiPage
<Serializable()> _
<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Public Class MultiPaneControlToolboxItem
    Inherits ToolboxItem

    Public Sub New()
        MyBase.New(GetType(MultiPaneControl))
    End Sub

    ''' <summary>
    ''' Used when the item is deserialized; state is restored by Deserialize instead of coming from
    ''' a type argument as in the other constructor.
    ''' </summary>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New()
        Deserialize(info, context)
    End Sub

    Protected Overrides Function CreateComponentsCore(host As IDesignerHost) As IComponent()
        ' TryCast yields Nothing if the transaction result is not an IComponent array.
        Return TryCast(DesignerTransactionUtility.DoInTransaction(host, _
            "MultiPaneControlTooboxItem_CreateControl", _
            AddressOf CreateControlWithOnePage, Nothing),  _
            IComponent())
    End Function

    Public Function CreateControlWithOnePage(host As IDesignerHost, theParam As Object) As Object
        Dim mpcControl As MultiPaneControl
        Dim mppPage As MultiPanePage
        mpcControl = DirectCast(host.CreateComponent(GetType(MultiPaneControl)), MultiPaneControl)
        mppPage = DirectCast(host.CreateComponent(GetType(MultiPanePage)), MultiPanePage)
        mpcControl.Controls.Add(mppPage)
        ' Only the container is returned; the page reaches the design surface as its child.
        Return New IComponent() {mpcControl}
    End Function
End Class
End Namespace
