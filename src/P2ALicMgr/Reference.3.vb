' Declares the client side of the licensing service: the ILicSvc contract, a LicSvcClient that
' forwards each operation to its WCF channel, and the data contracts and enums of this namespace.
' Every operation takes a session Guid as its first argument. GetEncryptKey returns a string,
' InitiateSession takes a byte array, and the User operations pass opaque byte arrays both ways,
' so LicenseValidator and the status enums appear in no signature here. The client has only a
' parameterless constructor, so it depends on exactly one configured client endpoint for ILicSvc.
' Disposing the client closes or aborts its channel, depending on the channel's state.
Namespace P2ALicMgr

    ''' <summary>
    ''' The licensing service's operations, as the program calls them. Every request and reply past
    ''' the handshake is a byte array encrypted with the ClientEncryption session.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="P2ALicMgr.ILicSvc")>
    Public Interface ILicSvc

        ''' <summary>
        ''' This is the only operation whose reply is a String rather than bytes or a Boolean.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicSvc/GetEncryptKey", ReplyAction:="http://tempuri.org/ILicSvc/GetEncryptKeyResponse")>
        Function GetEncryptKey(ByVal sessionId As System.Guid) As String

        ''' <summary>
        ''' This is the only operation with a Boolean reply. The key goes as a raw byte array, which
        ''' WCF carries as base64 in the message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicSvc/InitiateSession", ReplyAction:="http://tempuri.org/ILicSvc/InitiateSessionResponse")>
        Function InitiateSession(ByVal sessionId As System.Guid, ByVal encryptedKey() As Byte) As Boolean

        ''' <summary>
        ''' The five User operations share one shape: a Guid and a byte array in, a byte array out.
        ''' WCF doesn't look inside the arrays, so their format rests entirely on the two ends
        ''' agreeing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicSvc/UserValidateLicense", ReplyAction:="http://tempuri.org/ILicSvc/UserValidateLicenseResponse")>
        Function UserValidateLicense(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicSvc/UserActivateLicenseKey", ReplyAction:="http://tempuri.org/ILicSvc/UserActivateLicenseKeyResponse")>
        Function UserActivateLicenseKey(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicSvc/UserDeactivateLicenseKey", ReplyAction:="http://tempuri.org/ILicSvc/UserDeactivateLicenseKeyResponse")>
        Function UserDeactivateLicenseKey(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicSvc/UserStartTrial", ReplyAction:="http://tempuri.org/ILicSvc/UserStartTrialResponse")>
        Function UserStartTrial(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicSvc/UserGetTrialEndDate", ReplyAction:="http://tempuri.org/ILicSvc/UserGetTrialEndDateResponse")>
        Function UserGetTrialEndDate(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte()
    End Interface

    ''' <summary>
    ''' Client of the licensing service; its endpoint comes from App.config (system.serviceModel).
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Partial Public Class LicSvcClient
        Inherits System.ServiceModel.ClientBase(Of P2ALicMgr.ILicSvc)
        Implements P2ALicMgr.ILicSvc, System.IDisposable

        ''' <summary>
        ''' With only this constructor, the endpoint always comes from configuration. Creating the
        ''' client throws if zero or several client endpoints exist for ILicSvc.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Each method forwards its arguments to ClientBase.Channel unchanged. A failure surfaces
        ''' as an exception and faults the channel, after which Dispose below aborts instead of
        ''' closing.
        ''' </summary>
        Public Function GetEncryptKey(ByVal sessionId As System.Guid) As String Implements P2ALicMgr.ILicSvc.GetEncryptKey
            Return MyBase.Channel.GetEncryptKey(sessionId)
        End Function

        Public Function InitiateSession(ByVal sessionId As System.Guid, ByVal encryptedKey() As Byte) As Boolean Implements P2ALicMgr.ILicSvc.InitiateSession
            Return MyBase.Channel.InitiateSession(sessionId, encryptedKey)
        End Function

        Public Function UserValidateLicense(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte() Implements P2ALicMgr.ILicSvc.UserValidateLicense
            Return MyBase.Channel.UserValidateLicense(sessionId, validator)
        End Function

        Public Function UserActivateLicenseKey(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte() Implements P2ALicMgr.ILicSvc.UserActivateLicenseKey
            Return MyBase.Channel.UserActivateLicenseKey(sessionId, validator)
        End Function

        Public Function UserDeactivateLicenseKey(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte() Implements P2ALicMgr.ILicSvc.UserDeactivateLicenseKey
            Return MyBase.Channel.UserDeactivateLicenseKey(sessionId, validator)
        End Function

        Public Function UserStartTrial(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte() Implements P2ALicMgr.ILicSvc.UserStartTrial
            Return MyBase.Channel.UserStartTrial(sessionId, validator)
        End Function

        Public Function UserGetTrialEndDate(ByVal sessionId As System.Guid, ByVal validator() As Byte) As Byte() Implements P2ALicMgr.ILicSvc.UserGetTrialEndDate
            Return MyBase.Channel.UserGetTrialEndDate(sessionId, validator)
        End Function

        ''' <summary>
        ''' A faulted channel can't be closed, only aborted.
        ''' </summary>
        Private Sub Dispose() Implements System.IDisposable.Dispose
            ' Because the class re-implements IDisposable, a Using block calls this method rather
            ' than ClientBase's. A faulted channel is aborted at once, since Close on it would
            ' throw.
            If MyBase.State = System.ServiceModel.CommunicationState.Faulted Then
                MyBase.Abort()
            Else
                ' Close can still throw, for example on a timeout or a broken connection. Catching
                ' that and aborting keeps the Close failure from escaping a Using block and hiding
                ' the block's own exception.
                Try
                    MyBase.Close()
                Catch
                    MyBase.Abort()
                End Try
            End If
        End Sub
    End Class

    ''' <summary>
    ''' What the client sends to have a key validated, activated or deactivated, or a trial started.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="LicenseValidator", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr")>
    Partial Public Class LicenseValidator
        ''' <summary>
        ''' DataMember without a Name sends each property under its own name. Renaming a property
        ''' changes the message member, which then no longer matches the service's member of that
        ''' name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property LicKey As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property User As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property ProdCode As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property HdweId As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Comment As String
        ''' <summary>
        ''' An unset deactivationReason is 0, which is UserInitiatedDeactivation, the enum's only
        ''' member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property deactivationReason As DeactivationReason
    End Class

    <System.Runtime.Serialization.DataContractAttribute(Name:="Order", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr")>
    Partial Public Class Order
    End Class

    ''' <summary>
    ''' DataContractSerializer sends enum members by name, not number, so renaming one changes what
    ''' goes over the wire, while the integers matter only inside this program. 0 is UnknownError,
    ''' so a default status reads as that; 7 to 10 are unused.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="RegistrationStatus", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr")>
    Public Enum RegistrationStatus As Integer
        <System.Runtime.Serialization.EnumMemberAttribute()> UnknownError = 0
        <System.Runtime.Serialization.EnumMemberAttribute()> Success = 1
        <System.Runtime.Serialization.EnumMemberAttribute()> AlreadyActivatedOnThisMachine = 2
        <System.Runtime.Serialization.EnumMemberAttribute()> AlreadyActivatedOnAnotherMachine = 3
        <System.Runtime.Serialization.EnumMemberAttribute()> LicenseKeyNotActivated = 4
        <System.Runtime.Serialization.EnumMemberAttribute()> InvalidLicenseKey = 5
        <System.Runtime.Serialization.EnumMemberAttribute()> InvalidHardwareId = 6
        <System.Runtime.Serialization.EnumMemberAttribute()> TrialStarted = 11
        <System.Runtime.Serialization.EnumMemberAttribute()> TrialExpired = 12
    End Enum

    <System.Runtime.Serialization.DataContractAttribute(Name:="DeactivationReason", [Namespace]:="http://schemas.datacontract.org/2004/07/P2ALicMgr")>
    Public Enum DeactivationReason As Integer
        ''' <summary>
        ''' DataContractSerializer rejects an enum value that has no member, so this enum can carry
        ''' only UserInitiatedDeactivation.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()> UserInitiatedDeactivation = 0
    End Enum

    ''' <summary>
    ''' Names of the licence settings kept in AppSettings.
    ''' </summary>
    Public Enum AppSetting
        ''' <summary>
        ''' The member's name, via ToString, is "LicenseKey"; renaming the member changes that text.
        ''' </summary>
        LicenseKey
    End Enum
End Namespace
