' Two data-contract classes, Subscription and Product, carry record data through
' DataContractSerializer and raise INotifyPropertyChanged events when a property really changes.
' Each public property wraps one private backing field. Each setter compares the incoming value
' with the stored one, writes the field only on a difference, and then calls RaisePropertyChanged
' with the property's name. Value-typed and nullable fields are compared with Equals, while
' strings and arrays are compared by reference, so what counts as a change differs by member type.
' Product holds arrays of Subscription, and Subscription holds arrays of Order, so serializing a
' Product also writes the nested Subscription data. Each class keeps unrecognised incoming XML in
' ExtensionData, so a received object can be sent back without losing members this code does not
' declare.
Option Strict On
Option Explicit On


Namespace P2ALicMgr
    
    ''' <summary>
    ''' The contract name and namespace are set explicitly, so the XML element and type names stay
    ''' fixed even if the CLR class or namespace is renamed. Serializable also lets runtime
    ''' formatters handle the type through its fields. DebuggerStepThrough makes the debugger step
    ''' over these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Subscription", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr")>  _
    Public Class Subscription
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML members that DataContractSerializer reads but cannot map to a declared
        ''' property. It is excluded from runtime (field-based) serialization, so only the
        ''' data-contract path keeps this data across a round trip.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Every backing field is marked OptionalField. A runtime-formatter stream that lacks a
        ''' field therefore still deserializes, and the field keeps its default. For Id that default
        ''' is 0, not Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        ''' <summary>
        ''' Nullable, so a missing or nil element stays Nothing and is not read as 0. Comparing this
        ''' field with 0 therefore needs HasValue first.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Product_IdField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Trial_PriceField As System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Trial_FrequencyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Trial_Number_of_OccurrencesField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Recurring_PriceField As System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Frequency_IntervalField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Frequency_ValueField As System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Recurring_TypeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private No_Of_OccurrencesField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' The two Access flags are independent Nullable(Of Boolean) values, each with three
        ''' states: Nothing, True and False. No code here keeps them consistent with each other.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Access_All_ProductsField As System.Nullable(Of Boolean)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Access_Subset_ProductsField As System.Nullable(Of Boolean)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ComponentsField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Perform_RedirectField As System.Nullable(Of Boolean)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Redirect_URLField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Custom_FieldField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Currency_CodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Product_Image_URLField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Instant_Buy_URLField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Sales_Page_URLField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Affiliate_SellableField As System.Nullable(Of Boolean)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Commission_RateField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Created_AtField As System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Updated_AtField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' Array of Order. It is left Nothing unless a setter or the serializer assigns it, so
        ''' callers must check for Nothing before indexing it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrdersField() As Order
        
        ''' <summary>
        ''' DataContractSerializer reads and writes unknown members through this property.
        ''' Browsable(False) hides it from designer property grids. It is Overridable and raises no
        ''' change event, so a subclass may redirect the storage without notifying listeners.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Overridable Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Id, Name, Product_Id and Trial_Price carry no Order. DataContractSerializer writes
        ''' unordered members first, alphabetically, so the output begins Id, Name, Product_Id,
        ''' Trial_Price, then Trial_Frequency (Order 4) and the rest in ascending Order.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                ' Plain Integer value comparison. A new instance starts at 0, so setting Id to 0
                ' changes nothing and raises no event, while setting 5 twice raises only once.
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                ' Reference comparison for strings. Assigning a different String instance with the
                ' same text still counts as a change and raises the event. Assigning Nothing over
                ' Nothing raises nothing.
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Product_Id() As System.Nullable(Of Integer)
            Get
                Return Me.Product_IdField
            End Get
            Set
                ' Nullable Equals treats two Nothing values as equal, and Nothing against a value
                ' as unequal. Moving from Nothing to 0 therefore raises the event, but setting 0
                ' again does not.
                If (Me.Product_IdField.Equals(value) <> true) Then
                    Me.Product_IdField = value
                    Me.RaisePropertyChanged("Product_Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Trial_Price() As System.Nullable(Of Decimal)
            Get
                Return Me.Trial_PriceField
            End Get
            Set
                ' Decimal equality ignores scale. If the field holds 9.90 and 9.9 is assigned, the
                ' two are equal, so the field keeps 9.90 and no event is raised.
                If (Me.Trial_PriceField.Equals(value) <> true) Then
                    Me.Trial_PriceField = value
                    Me.RaisePropertyChanged("Trial_Price")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Explicit Order values from here on fix the element sequence the serializer writes. A new
        ''' member must take a value that places it where the peer expects it in that sequence.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property Trial_Frequency() As String
            Get
                Return Me.Trial_FrequencyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Trial_FrequencyField, value) <> true) Then
                    Me.Trial_FrequencyField = value
                    Me.RaisePropertyChanged("Trial_Frequency")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property Trial_Number_of_Occurrences() As System.Nullable(Of Integer)
            Get
                Return Me.Trial_Number_of_OccurrencesField
            End Get
            Set
                ' Integer count stored as nullable, so "not set" (Nothing) stays distinct from an
                ' explicit 0.
                If (Me.Trial_Number_of_OccurrencesField.Equals(value) <> true) Then
                    Me.Trial_Number_of_OccurrencesField = value
                    Me.RaisePropertyChanged("Trial_Number_of_Occurrences")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property Recurring_Price() As System.Nullable(Of Decimal)
            Get
                Return Me.Recurring_PriceField
            End Get
            Set
                If (Me.Recurring_PriceField.Equals(value) <> true) Then
                    Me.Recurring_PriceField = value
                    Me.RaisePropertyChanged("Recurring_Price")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public Property Frequency_Interval() As String
            Get
                Return Me.Frequency_IntervalField
            End Get
            Set
                ' String member, compared by reference like the other string setters. Callers that
                ' rebuild equal strings will raise redundant PropertyChanged events.
                If (Object.ReferenceEquals(Me.Frequency_IntervalField, value) <> true) Then
                    Me.Frequency_IntervalField = value
                    Me.RaisePropertyChanged("Frequency_Interval")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public Property Frequency_Value() As System.Nullable(Of Decimal)
            Get
                Return Me.Frequency_ValueField
            End Get
            Set
                ' Frequency_Value is Decimal, not Integer, so fractional values such as 1.5 pass
                ' through unchanged. The same scale-insensitive comparison applies as for the
                ' prices.
                If (Me.Frequency_ValueField.Equals(value) <> true) Then
                    Me.Frequency_ValueField = value
                    Me.RaisePropertyChanged("Frequency_Value")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public Property Recurring_Type() As String
            Get
                Return Me.Recurring_TypeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Recurring_TypeField, value) <> true) Then
                    Me.Recurring_TypeField = value
                    Me.RaisePropertyChanged("Recurring_Type")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public Property No_Of_Occurrences() As System.Nullable(Of Integer)
            Get
                Return Me.No_Of_OccurrencesField
            End Get
            Set
                ' Same nullable-Integer rule as Trial_Number_of_Occurrences: Nothing and 0 are
                ' different states, and only a transition between unequal values notifies.
                If (Me.No_Of_OccurrencesField.Equals(value) <> true) Then
                    Me.No_Of_OccurrencesField = value
                    Me.RaisePropertyChanged("No_Of_Occurrences")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public Property Access_All_Products() As System.Nullable(Of Boolean)
            Get
                Return Me.Access_All_ProductsField
            End Get
            Set
                ' Nullable(Of Boolean) Equals: Nothing to False is a change and raises, while
                ' False to False does not.
                If (Me.Access_All_ProductsField.Equals(value) <> true) Then
                    Me.Access_All_ProductsField = value
                    Me.RaisePropertyChanged("Access_All_Products")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public Property Access_Subset_Products() As System.Nullable(Of Boolean)
            Get
                Return Me.Access_Subset_ProductsField
            End Get
            Set
                If (Me.Access_Subset_ProductsField.Equals(value) <> true) Then
                    Me.Access_Subset_ProductsField = value
                    Me.RaisePropertyChanged("Access_Subset_Products")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public Property Components() As String
            Get
                Return Me.ComponentsField
            End Get
            Set
                ' Components is held as one opaque String. Nothing here splits or checks its
                ' contents.
                If (Object.ReferenceEquals(Me.ComponentsField, value) <> true) Then
                    Me.ComponentsField = value
                    Me.RaisePropertyChanged("Components")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)>  _
        Public Property Perform_Redirect() As System.Nullable(Of Boolean)
            Get
                Return Me.Perform_RedirectField
            End Get
            Set
                ' The Boolean flag and Redirect_URL are stored independently, so the flag can be
                ' True while the URL is Nothing.
                If (Me.Perform_RedirectField.Equals(value) <> true) Then
                    Me.Perform_RedirectField = value
                    Me.RaisePropertyChanged("Perform_Redirect")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=15)>  _
        Public Property Redirect_URL() As String
            Get
                Return Me.Redirect_URLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Redirect_URLField, value) <> true) Then
                    Me.Redirect_URLField = value
                    Me.RaisePropertyChanged("Redirect_URL")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=16)>  _
        Public Property Custom_Field() As String
            Get
                Return Me.Custom_FieldField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Custom_FieldField, value) <> true) Then
                    Me.Custom_FieldField = value
                    Me.RaisePropertyChanged("Custom_Field")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=17)>  _
        Public Property Currency_Code() As String
            Get
                Return Me.Currency_CodeField
            End Get
            Set
                ' Currency_Code is free text with no validation, so any string, including Nothing
                ' or an empty string, is accepted and serialized as given.
                If (Object.ReferenceEquals(Me.Currency_CodeField, value) <> true) Then
                    Me.Currency_CodeField = value
                    Me.RaisePropertyChanged("Currency_Code")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)>  _
        Public Property Product_Image_URL() As String
            Get
                Return Me.Product_Image_URLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Product_Image_URLField, value) <> true) Then
                    Me.Product_Image_URLField = value
                    Me.RaisePropertyChanged("Product_Image_URL")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)>  _
        Public Property Instant_Buy_URL() As String
            Get
                Return Me.Instant_Buy_URLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Instant_Buy_URLField, value) <> true) Then
                    Me.Instant_Buy_URLField = value
                    Me.RaisePropertyChanged("Instant_Buy_URL")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)>  _
        Public Property Sales_Page_URL() As String
            Get
                Return Me.Sales_Page_URLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Sales_Page_URLField, value) <> true) Then
                    Me.Sales_Page_URLField = value
                    Me.RaisePropertyChanged("Sales_Page_URL")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=21)>  _
        Public Property Affiliate_Sellable() As System.Nullable(Of Boolean)
            Get
                Return Me.Affiliate_SellableField
            End Get
            Set
                If (Me.Affiliate_SellableField.Equals(value) <> true) Then
                    Me.Affiliate_SellableField = value
                    Me.RaisePropertyChanged("Affiliate_Sellable")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=22)>  _
        Public Property Commission_Rate() As System.Nullable(Of Integer)
            Get
                Return Me.Commission_RateField
            End Get
            Set
                ' Commission_Rate is a nullable Integer, so a fractional rate cannot be stored. A
                ' caller holding 12.5 must convert the value before assigning it.
                If (Me.Commission_RateField.Equals(value) <> true) Then
                    Me.Commission_RateField = value
                    Me.RaisePropertyChanged("Commission_Rate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=23)>  _
        Public Property Created_At() As System.Nullable(Of Date)
            Get
                Return Me.Created_AtField
            End Get
            Set
                ' Date equality compares ticks only and ignores Kind. Assigning the same clock
                ' value as Utc over a stored Local value is equal, so the stored Kind is kept and
                ' no event is raised.
                If (Me.Created_AtField.Equals(value) <> true) Then
                    Me.Created_AtField = value
                    Me.RaisePropertyChanged("Created_At")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=24)>  _
        Public Property Updated_At() As System.Nullable(Of Date)
            Get
                Return Me.Updated_AtField
            End Get
            Set
                ' Updated_At follows the same rule as Created_At. Nothing here requires it to be
                ' later than Created_At.
                If (Me.Updated_AtField.Equals(value) <> true) Then
                    Me.Updated_AtField = value
                    Me.RaisePropertyChanged("Updated_At")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' EmitDefaultValue:=False means a Nothing array is left out of the XML entirely instead of
        ''' being written as nil. An empty array is not the default, so it is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=25)>  _
        Public Property Orders() As Order()
            Get
                Return Me.OrdersField
            End Get
            Set
                ' Arrays are compared by reference. Changing an element inside the current array,
                ' or re-assigning the same array, raises no event; only a different array instance
                ' notifies.
                If (Object.ReferenceEquals(Me.OrdersField, value) <> true) Then
                    Me.OrdersField = value
                    Me.RaisePropertyChanged("Orders")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners attach here. Every setter above raises this event synchronously, on the thread
        ''' that made the assignment.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so derived classes can raise notifications for their own members. The name
        ''' passed should match the property name exactly, because binding listeners match on that
        ''' text.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so setters work without
            ' subscribers. A handler that throws propagates out of the setter, after the field has
            ' already been updated.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Same contract setup as Subscription: a fixed contract name and namespace, runtime
    ''' Serializable, and DebuggerStepThrough on its members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Product", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr")>  _
    Public Class Product
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Unknown XML members for a Product are kept here for round trips. As in Subscription, the
        ''' field is excluded from runtime serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' All Product backing fields are OptionalField too, so missing fields in a
        ''' runtime-formatter stream keep their defaults; Id defaults to 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Product_TypeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PriceField As System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private License_TypeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Custom_FieldField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Currency_CodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Product_Image_URLField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Sales_Page_URLField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Created_AtField As System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Updated_AtField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' TrialKey is an ordinary optional string. It is serialized like any other member, with no
        ''' masking.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TrialKeyField As String
        
        ''' <summary>
        ''' Nested Subscription array. Serializing a Product writes each contained Subscription,
        ''' with its own Orders, inside this element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SubscriptionsField() As Subscription
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LicensesField() As License
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrdersField() As Order
        
        ''' <summary>
        ''' Same extension-data accessor as in Subscription: hidden from designers, Overridable, and
        ''' raising no change event.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Overridable Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Id and Product_Type carry no Order, so the serializer writes them first, alphabetically
        ''' (Id, then Product_Type), before Name at Order 2. Name therefore follows Product_Type
        ''' even though its field is declared earlier.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                ' Value comparison on a non-nullable Integer. Assigning 0 to a new Product changes
                ' nothing and raises nothing.
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Product_Type() As String
            Get
                Return Me.Product_TypeField
            End Get
            Set
                ' Reference comparison: a new String instance with identical text still raises
                ' PropertyChanged("Product_Type").
                If (Object.ReferenceEquals(Me.Product_TypeField, value) <> true) Then
                    Me.Product_TypeField = value
                    Me.RaisePropertyChanged("Product_Type")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Code() As String
            Get
                Return Me.CodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CodeField, value) <> true) Then
                    Me.CodeField = value
                    Me.RaisePropertyChanged("Code")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property Price() As System.Nullable(Of Decimal)
            Get
                Return Me.PriceField
            End Get
            Set
                ' Decimal comparison ignores scale, so 10 and 10.00 are equal. An assignment that
                ' differs only in trailing zeros keeps the stored scale and does not notify.
                If (Me.PriceField.Equals(value) <> true) Then
                    Me.PriceField = value
                    Me.RaisePropertyChanged("Price")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property License_Type() As String
            Get
                Return Me.License_TypeField
            End Get
            Set
                ' License_Type is held as free text. Nothing here restricts it to a fixed set of
                ' values.
                If (Object.ReferenceEquals(Me.License_TypeField, value) <> true) Then
                    Me.License_TypeField = value
                    Me.RaisePropertyChanged("License_Type")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property Custom_Field() As String
            Get
                Return Me.Custom_FieldField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Custom_FieldField, value) <> true) Then
                    Me.Custom_FieldField = value
                    Me.RaisePropertyChanged("Custom_Field")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public Property Currency_Code() As String
            Get
                Return Me.Currency_CodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Currency_CodeField, value) <> true) Then
                    Me.Currency_CodeField = value
                    Me.RaisePropertyChanged("Currency_Code")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public Property Product_Image_URL() As String
            Get
                Return Me.Product_Image_URLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Product_Image_URLField, value) <> true) Then
                    Me.Product_Image_URLField = value
                    Me.RaisePropertyChanged("Product_Image_URL")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public Property Sales_Page_URL() As String
            Get
                Return Me.Sales_Page_URLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Sales_Page_URLField, value) <> true) Then
                    Me.Sales_Page_URLField = value
                    Me.RaisePropertyChanged("Sales_Page_URL")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public Property Created_At() As System.Nullable(Of Date)
            Get
                Return Me.Created_AtField
            End Get
            Set
                ' Created_At uses Date equality, which ignores Kind. A value that differs only in
                ' Kind is treated as unchanged and is not stored.
                If (Me.Created_AtField.Equals(value) <> true) Then
                    Me.Created_AtField = value
                    Me.RaisePropertyChanged("Created_At")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public Property Updated_At() As System.Nullable(Of Date)
            Get
                Return Me.Updated_AtField
            End Get
            Set
                If (Me.Updated_AtField.Equals(value) <> true) Then
                    Me.Updated_AtField = value
                    Me.RaisePropertyChanged("Updated_At")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public Property TrialKey() As String
            Get
                Return Me.TrialKeyField
            End Get
            Set
                ' Reference comparison applies here too. Assigning Nothing clears the key and
                ' raises the event only if a key was present.
                If (Object.ReferenceEquals(Me.TrialKeyField, value) <> true) Then
                    Me.TrialKeyField = value
                    Me.RaisePropertyChanged("TrialKey")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' EmitDefaultValue:=False on all three Product arrays. When an array is Nothing, its
        ''' element is omitted from the XML, and on deserialization it stays Nothing instead of
        ''' becoming an empty array.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=13)>  _
        Public Property Subscriptions() As Subscription()
            Get
                Return Me.SubscriptionsField
            End Get
            Set
                ' Replacing the array instance is the only way to notify listeners. Editing
                ' elements in place leaves the reference unchanged and raises nothing.
                If (Object.ReferenceEquals(Me.SubscriptionsField, value) <> true) Then
                    Me.SubscriptionsField = value
                    Me.RaisePropertyChanged("Subscriptions")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=14)>  _
        Public Property Licenses() As License()
            Get
                Return Me.LicensesField
            End Get
            Set
                ' Licenses follows the same reference rule as Subscriptions. Nothing and an empty
                ' array are distinct states here.
                If (Object.ReferenceEquals(Me.LicensesField, value) <> true) Then
                    Me.LicensesField = value
                    Me.RaisePropertyChanged("Licenses")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=15)>  _
        Public Property Orders() As Order()
            Get
                Return Me.OrdersField
            End Get
            Set
                ' Orders follows the same reference rule. A Product and its nested Subscriptions
                ' each keep their own separate Orders arrays.
                If (Object.ReferenceEquals(Me.OrdersField, value) <> true) Then
                    Me.OrdersField = value
                    Me.RaisePropertyChanged("Orders")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Change notifications for Product are raised separately from those of any nested
        ''' Subscription. Changing a Subscription's property does not raise this event.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Product has its own copy of this helper. Each class raises only its own event, passing
        ''' itself as sender.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
