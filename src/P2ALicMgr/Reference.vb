' Defines three serializable records, License, Activation and Customer, that travel as XML under
' fixed data-contract names and one shared XML namespace, and that can notify listeners when a
' property changes. Customer holds License and Order arrays, and each License holds an Activation
' array, so serializing one Customer writes out the whole tree beneath it. Each class keeps any
' XML elements it does not recognize in ExtensionData, so reading and then rewriting an object
' passes them on unchanged. Every setter follows the same rule: the field is stored, and
' PropertyChanged is raised, only when the new value differs from the current one.
Namespace P2ALicMgr
    
    ''' <summary>
    ''' The DataContract Name and Namespace set the XML element name and namespace that the
    ''' serializer matches, so renaming this VB class leaves the wire format as it is, but editing
    ''' either argument stops it from reading data written under the old values. DebuggerStepThrough
    ''' makes the debugger step over these accessors instead of into them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="License", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr"),  _
     System.SerializableAttribute()>  _
    Public Class License
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the unknown elements the DataContractSerializer collected while reading, so they
        ''' can be written back out. NonSerialized keeps this field out of formatter-based
        ''' serialization, which the Serializable attribute otherwise enables for every field.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter-based deserialization accept a payload that lacks this
        ''' field, leaving it at its default, which is 0 for this Integer.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer
        
        ''' <summary>
        ''' Nullable, so "no value" is kept apart from 0; a payload with no value sets HasValue to
        ''' False rather than storing 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Product_idField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Order_IdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Customer_IdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Order_RefundedField As Global.System.Nullable(Of Boolean)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KeyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ValidField As Global.System.Nullable(Of Boolean)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Subscription_IdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SubscriptionStartField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SubscriptionEndField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActivationCountField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DateAddedField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastActivationDateField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DateBlockedField As Global.System.Nullable(Of Date)
        
        ''' <summary>
        ''' Null until assigned or read from XML; no empty array is created for it, so callers must
        ''' check for Nothing before looping over it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActivationsField() As Activation
        
        ''' <summary>
        ''' IExtensibleDataObject member used by the serializer itself. Clearing it or building a
        ''' new object from scratch drops any unknown elements, so a round trip then no longer keeps
        ''' them.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataMember on the property makes the property name the XML element name, so renaming Id
        ''' changes the wire format. Without an Order, this member and Product_id are written before
        ''' all ordered members, alphabetically among themselves: Id, then Product_id.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                ' Integer.Equals compares values, so assigning the same number again, for example
                ' 7 over 7, neither writes the field nor raises PropertyChanged.
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Sorted with Id as a member that has no Order, so it comes second in the XML, before
        ''' Order_Id.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Product_id() As Global.System.Nullable(Of Integer)
            Get
                Return Me.Product_idField
            End Get
            Set
                ' Nullable.Equals counts two empty values as equal and an empty value as different
                ' from any number: Nothing over Nothing and 3 over 3 raise no event, while Nothing
                ' over 3 or 3 over Nothing does.
                If (Me.Product_idField.Equals(value) <> true) Then
                    Me.Product_idField = value
                    Me.RaisePropertyChanged("Product_id")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order values fix the XML element sequence that is read and written; members with an
        ''' Order come after the unordered Id and Product_id, in rising Order.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Order_Id() As Global.System.Nullable(Of Integer)
            Get
                Return Me.Order_IdField
            End Get
            Set
                If (Me.Order_IdField.Equals(value) <> true) Then
                    Me.Order_IdField = value
                    Me.RaisePropertyChanged("Order_Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Customer_Id() As Global.System.Nullable(Of Integer)
            Get
                Return Me.Customer_IdField
            End Get
            Set
                If (Me.Customer_IdField.Equals(value) <> true) Then
                    Me.Customer_IdField = value
                    Me.RaisePropertyChanged("Customer_Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property Order_Refunded() As Global.System.Nullable(Of Boolean)
            Get
                Return Me.Order_RefundedField
            End Get
            Set
                If (Me.Order_RefundedField.Equals(value) <> true) Then
                    Me.Order_RefundedField = value
                    Me.RaisePropertyChanged("Order_Refunded")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property Key() As String
            Get
                Return Me.KeyField
            End Get
            Set
                ' Strings are compared by reference, not by content. A different String instance
                ' with the same text still counts as a change, so the field is replaced and
                ' PropertyChanged is raised even though the visible value looks the same.
                If (Object.ReferenceEquals(Me.KeyField, value) <> true) Then
                    Me.KeyField = value
                    Me.RaisePropertyChanged("Key")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property Valid() As Global.System.Nullable(Of Boolean)
            Get
                Return Me.ValidField
            End Get
            Set
                ' Three states are kept apart: Nothing, True and False. Only a move between two of
                ' them raises the event.
                If (Me.ValidField.Equals(value) <> true) Then
                    Me.ValidField = value
                    Me.RaisePropertyChanged("Valid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public Property Subscription_Id() As Global.System.Nullable(Of Integer)
            Get
                Return Me.Subscription_IdField
            End Get
            Set
                If (Me.Subscription_IdField.Equals(value) <> true) Then
                    Me.Subscription_IdField = value
                    Me.RaisePropertyChanged("Subscription_Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public Property SubscriptionStart() As Global.System.Nullable(Of Date)
            Get
                Return Me.SubscriptionStartField
            End Get
            Set
                ' DateTime equality compares ticks only and ignores Kind. Setting a UTC 10:00 over
                ' a stored local 10:00 with the same ticks is therefore seen as no change, and the
                ' stored value keeps its old Kind.
                If (Me.SubscriptionStartField.Equals(value) <> true) Then
                    Me.SubscriptionStartField = value
                    Me.RaisePropertyChanged("SubscriptionStart")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public Property SubscriptionEnd() As Global.System.Nullable(Of Date)
            Get
                Return Me.SubscriptionEndField
            End Get
            Set
                If (Me.SubscriptionEndField.Equals(value) <> true) Then
                    Me.SubscriptionEndField = value
                    Me.RaisePropertyChanged("SubscriptionEnd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public Property ActivationCount() As Global.System.Nullable(Of Integer)
            Get
                Return Me.ActivationCountField
            End Get
            Set
                If (Me.ActivationCountField.Equals(value) <> true) Then
                    Me.ActivationCountField = value
                    Me.RaisePropertyChanged("ActivationCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public Property DateAdded() As Global.System.Nullable(Of Date)
            Get
                Return Me.DateAddedField
            End Get
            Set
                If (Me.DateAddedField.Equals(value) <> true) Then
                    Me.DateAddedField = value
                    Me.RaisePropertyChanged("DateAdded")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public Property LastActivationDate() As Global.System.Nullable(Of Date)
            Get
                Return Me.LastActivationDateField
            End Get
            Set
                If (Me.LastActivationDateField.Equals(value) <> true) Then
                    Me.LastActivationDateField = value
                    Me.RaisePropertyChanged("LastActivationDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public Property DateBlocked() As Global.System.Nullable(Of Date)
            Get
                Return Me.DateBlockedField
            End Get
            Set
                If (Me.DateBlockedField.Equals(value) <> true) Then
                    Me.DateBlockedField = value
                    Me.RaisePropertyChanged("DateBlocked")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' EmitDefaultValue False leaves the Activations element out of the XML entirely while the
        ''' array is Nothing; an empty array is still written as an empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=14)>  _
        Public Property Activations() As Activation()
            Get
                Return Me.ActivationsField
            End Get
            Set
                ' Compared by reference: changing elements inside the current array, or assigning
                ' the same array again, raises no event. Only a different array instance, or
                ' Nothing, counts as a change.
                If (Object.ReferenceEquals(Me.ActivationsField, value) <> true) Then
                    Me.ActivationsField = value
                    Me.RaisePropertyChanged("Activations")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised on the thread that runs the setter, after the field has been updated, so handlers
        ''' see the new value.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every setter in this class funnels through here with its own property name as a string,
        ''' so a renamed property needs its string updated too, or listeners receive the old name.
        ''' RaiseEvent does nothing when no handler is attached, and while the serializer fills an
        ''' object none can be attached yet.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Matched in XML by the name Activation in the same namespace as License, which is how
    ''' License.Activations elements are read back into this type. The extension data, change
    ''' notification and field handling work as in License.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Activation", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr"),  _
     System.SerializableAttribute()>  _
    Public Class Activation
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Kept out of formatter-based serialization, as in License; the data-contract round trip
        ''' uses it through ExtensionData.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer
        
        ''' <summary>
        ''' Nullable, so an activation that carries no License_Id keeps HasValue False instead of 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private License_IdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HardwareCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActivationTimeField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DeactivationTimeField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IPAddressField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DeactivationReasonField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CommentField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DeactivationUserField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActivationUserField As String
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Without an Order, Id and License_Id are written first, alphabetically, ahead of
        ''' HardwareCode at Order 2.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Sorted after Id by name among the members that have no Order. Renaming the property
        ''' changes its XML element name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property License_Id() As Global.System.Nullable(Of Integer)
            Get
                Return Me.License_IdField
            End Get
            Set
                If (Me.License_IdField.Equals(value) <> true) Then
                    Me.License_IdField = value
                    Me.RaisePropertyChanged("License_Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property HardwareCode() As String
            Get
                Return Me.HardwareCodeField
            End Get
            Set
                ' A different String instance with equal text still counts as a change here,
                ' because the comparison is by reference.
                If (Object.ReferenceEquals(Me.HardwareCodeField, value) <> true) Then
                    Me.HardwareCodeField = value
                    Me.RaisePropertyChanged("HardwareCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property ActivationTime() As Global.System.Nullable(Of Date)
            Get
                Return Me.ActivationTimeField
            End Get
            Set
                ' Ticks alone decide equality, so a value that differs only in Kind is not stored
                ' and raises no event.
                If (Me.ActivationTimeField.Equals(value) <> true) Then
                    Me.ActivationTimeField = value
                    Me.RaisePropertyChanged("ActivationTime")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property DeactivationTime() As Global.System.Nullable(Of Date)
            Get
                Return Me.DeactivationTimeField
            End Get
            Set
                If (Me.DeactivationTimeField.Equals(value) <> true) Then
                    Me.DeactivationTimeField = value
                    Me.RaisePropertyChanged("DeactivationTime")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property IPAddress() As String
            Get
                Return Me.IPAddressField
            End Get
            Set
                If (Object.ReferenceEquals(Me.IPAddressField, value) <> true) Then
                    Me.IPAddressField = value
                    Me.RaisePropertyChanged("IPAddress")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property DeactivationReason() As Global.System.Nullable(Of Integer)
            Get
                Return Me.DeactivationReasonField
            End Get
            Set
                ' The Integer is stored as it arrives; this class applies no range check to it,
                ' and Nothing stays apart from 0.
                If (Me.DeactivationReasonField.Equals(value) <> true) Then
                    Me.DeactivationReasonField = value
                    Me.RaisePropertyChanged("DeactivationReason")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public Property Comment() As String
            Get
                Return Me.CommentField
            End Get
            Set
                ' Reference comparison, as for the other String members: an equal but distinct
                ' string raises the event again.
                If (Object.ReferenceEquals(Me.CommentField, value) <> true) Then
                    Me.CommentField = value
                    Me.RaisePropertyChanged("Comment")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public Property DeactivationUser() As String
            Get
                Return Me.DeactivationUserField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DeactivationUserField, value) <> true) Then
                    Me.DeactivationUserField = value
                    Me.RaisePropertyChanged("DeactivationUser")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public Property ActivationUser() As String
            Get
                Return Me.ActivationUserField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ActivationUserField, value) <> true) Then
                    Me.ActivationUserField = value
                    Me.RaisePropertyChanged("ActivationUser")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised synchronously from each setter after the field is written.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Called with the literal property name from each setter, so that string must follow any
        ''' renaming of the property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Top of the tree: serializing a Customer also writes each nested License and, inside those,
    ''' each Activation, plus the Order array. The data-contract name and namespace follow the same
    ''' matching rule as the other two classes.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Customer", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr"),  _
     System.SerializableAttribute()>  _
    Public Class Customer
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Excluded from formatter-based serialization; ExtensionData exposes it to the
        ''' data-contract serializer.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EMailField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PayPalEMailField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BusinessNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BusinessVATNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IPAddressField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingAddress1Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingAddress2Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingCityField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingRegionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingPostCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingCountryField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CanMarketToField As Global.System.Nullable(Of Boolean)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DateAddedField As Global.System.Nullable(Of Date)
        
        ''' <summary>
        ''' Stays Nothing unless assigned or read from XML; callers must check for that before
        ''' looping.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LicensesField() As License
        
        ''' <summary>
        ''' Element type Order; like LicensesField, this stays Nothing until assigned.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrdersField() As Order
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Without an Order, Id and Name lead the XML in alphabetical order, ahead of EMail at
        ''' Order 2.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                ' Compared by reference, so a new String with the same text replaces the field and
                ' raises PropertyChanged.
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property EMail() As String
            Get
                Return Me.EMailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EMailField, value) <> true) Then
                    Me.EMailField = value
                    Me.RaisePropertyChanged("EMail")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property PayPalEMail() As String
            Get
                Return Me.PayPalEMailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PayPalEMailField, value) <> true) Then
                    Me.PayPalEMailField = value
                    Me.RaisePropertyChanged("PayPalEMail")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property BusinessName() As String
            Get
                Return Me.BusinessNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BusinessNameField, value) <> true) Then
                    Me.BusinessNameField = value
                    Me.RaisePropertyChanged("BusinessName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property BusinessVATNumber() As String
            Get
                Return Me.BusinessVATNumberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BusinessVATNumberField, value) <> true) Then
                    Me.BusinessVATNumberField = value
                    Me.RaisePropertyChanged("BusinessVATNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property IPAddress() As String
            Get
                Return Me.IPAddressField
            End Get
            Set
                If (Object.ReferenceEquals(Me.IPAddressField, value) <> true) Then
                    Me.IPAddressField = value
                    Me.RaisePropertyChanged("IPAddress")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public Property BillingAddress1() As String
            Get
                Return Me.BillingAddress1Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingAddress1Field, value) <> true) Then
                    Me.BillingAddress1Field = value
                    Me.RaisePropertyChanged("BillingAddress1")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public Property BillingAddress2() As String
            Get
                Return Me.BillingAddress2Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingAddress2Field, value) <> true) Then
                    Me.BillingAddress2Field = value
                    Me.RaisePropertyChanged("BillingAddress2")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public Property BillingCity() As String
            Get
                Return Me.BillingCityField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingCityField, value) <> true) Then
                    Me.BillingCityField = value
                    Me.RaisePropertyChanged("BillingCity")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public Property BillingRegion() As String
            Get
                Return Me.BillingRegionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingRegionField, value) <> true) Then
                    Me.BillingRegionField = value
                    Me.RaisePropertyChanged("BillingRegion")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public Property BillingPostCode() As String
            Get
                Return Me.BillingPostCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingPostCodeField, value) <> true) Then
                    Me.BillingPostCodeField = value
                    Me.RaisePropertyChanged("BillingPostCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public Property BillingCountry() As String
            Get
                Return Me.BillingCountryField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingCountryField, value) <> true) Then
                    Me.BillingCountryField = value
                    Me.RaisePropertyChanged("BillingCountry")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public Property CanMarketTo() As Global.System.Nullable(Of Boolean)
            Get
                Return Me.CanMarketToField
            End Get
            Set
                ' Nothing, True and False are three separate states; moving between any two of
                ' them raises the event.
                If (Me.CanMarketToField.Equals(value) <> true) Then
                    Me.CanMarketToField = value
                    Me.RaisePropertyChanged("CanMarketTo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)>  _
        Public Property DateAdded() As Global.System.Nullable(Of Date)
            Get
                Return Me.DateAddedField
            End Get
            Set
                If (Me.DateAddedField.Equals(value) <> true) Then
                    Me.DateAddedField = value
                    Me.RaisePropertyChanged("DateAdded")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' With EmitDefaultValue False, a Customer whose Licenses is Nothing writes no Licenses
        ''' element, while an empty array is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=15)>  _
        Public Property Licenses() As License()
            Get
                Return Me.LicensesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.LicensesField, value) <> true) Then
                    Me.LicensesField = value
                    Me.RaisePropertyChanged("Licenses")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Comes last in the XML at Order 16 and, like Licenses, is left out entirely while
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=16)>  _
        Public Property Orders() As Order()
            Get
                Return Me.OrdersField
            End Get
            Set
                ' Replacing the array raises the event, but changing an element inside the same
                ' array does not.
                If (Object.ReferenceEquals(Me.OrdersField, value) <> true) Then
                    Me.OrdersField = value
                    Me.RaisePropertyChanged("Orders")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Shared by every setter above; when no handler is attached, RaiseEvent does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
