' Client for a remote service with two SOAP operations. The first sends an email, name, product,
' price, currency and transaction value and gets back a Token holding a key and a transaction
' value. The second sends a key, an email and a fingerprint and gets back a string. Each operation
' has a blocking form and an event-based asynchronous form; completion flows through a lazily
' created callback into a typed event argument. The address comes from application settings. A
' flag shared by Url and UseDefaultCredentials decides whether default credentials chosen
' automatically for a localhost address are dropped when the address changes.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace activatepuppy

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="activateSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class activate
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each operation keeps its own cached callback, so completions of the two operations raise
        ''' their own events and never mix.
        ''' </summary>
        Private GetKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActivateProductOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Shared by both operations: false only while the credential choice was made automatically
        ''' for a local starting address; any explicit set through the shadowed property makes it
        ''' true for good.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigned through the shadowed Url setter, so the local-address rule applies from the
            ' very first address.
            Me.Url = Global.Garmeria.My.MySettings.Default.Garmeria_activatepuppy_activate
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Order matters: the setter on the previous line marks the choice as explicit, and
                ' this line turns it back into an automatic one that a later non-local Url may
                ' undo.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' For example, if the client starts at localhost:8080 and the caller then points
                ' it at a remote host without ever touching UseDefaultCredentials, default
                ' credentials are switched off before the address changes. If the caller had set
                ' UseDefaultCredentials at any point, the flag is true and this step is skipped.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From here on, Url changes leave the credential setting alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetKeyCompleted As GetKeyCompletedEventHandler
        
        '''<remarks/>
        Public Event ActivateProductCompleted As ActivateProductCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetKey(ByVal Email As String, ByVal Name As String, ByVal Product As String, ByVal Price As Single, ByVal Currency As String, ByVal Trx As String) As Token
            ' Invoke maps array positions to the operation's parameters, so the six values must
            ' stay in this order; Price travels as a Single.
            Dim results() As Object = Me.Invoke("GetKey", New Object() {Email, Name, Product, Price, Currency, Trx})
            ' The response is read into a Token through its public Key and Trx properties, and
            ' element 0 holds that object.
            Return CType(results(0),Token)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetKeyAsync(ByVal Email As String, ByVal Name As String, ByVal Product As String, ByVal Price As Single, ByVal Currency As String, ByVal Trx As String)
            Me.GetKeyAsync(Email, Name, Product, Price, Currency, Trx, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetKeyAsync(ByVal Email As String, ByVal Name As String, ByVal Product As String, ByVal Price As Single, ByVal Currency As String, ByVal Trx As String, ByVal userState As Object)
            If (Me.GetKeyOperationCompleted Is Nothing) Then
                Me.GetKeyOperationCompleted = AddressOf Me.OnGetKeyOperationCompleted
            End If
            ' Returns immediately; the result arrives later through OnGetKeyOperationCompleted,
            ' and userState lets the caller match the event to this call or cancel it.
            Me.InvokeAsync("GetKey", New Object() {Email, Name, Product, Price, Currency, Trx}, Me.GetKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetKeyOperationCompleted(ByVal arg As Object)
            ' Skips building the event argument when no GetKeyCompleted handler is attached.
            If (Not (Me.GetKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetKeyCompleted(Me, New GetKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActivateProduct", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateProduct(ByVal Key As String, ByVal Email As String, ByVal FingerPrint As String) As String
            ' Same pattern as GetKey, with three string arguments in parameter order and a string
            ' result in element 0.
            Dim results() As Object = Me.Invoke("ActivateProduct", New Object() {Key, Email, FingerPrint})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ActivateProductAsync(ByVal Key As String, ByVal Email As String, ByVal FingerPrint As String)
            Me.ActivateProductAsync(Key, Email, FingerPrint, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActivateProductAsync(ByVal Key As String, ByVal Email As String, ByVal FingerPrint As String, ByVal userState As Object)
            If (Me.ActivateProductOperationCompleted Is Nothing) Then
                Me.ActivateProductOperationCompleted = AddressOf Me.OnActivateProductOperationCompleted
            End If
            ' Reuses the ActivateProduct callback created on the first asynchronous call of this
            ' operation.
            Me.InvokeAsync("ActivateProduct", New Object() {Key, Email, FingerPrint}, Me.ActivateProductOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateProductOperationCompleted(ByVal arg As Object)
            ' Tests the hidden backing field of ActivateProductCompleted so the event is raised
            ' only when someone listens.
            If (Not (Me.ActivateProductCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateProductCompleted(Me, New ActivateProductCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Token

        ''' <summary>
        ''' Holds the key returned by GetKey; XmlSerializer fills it through the Key property, and
        ''' it stays Nothing if the response omits that element.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' Holds the transaction value returned by GetKey, filled the same way through the Trx
        ''' property.
        ''' </summary>
        Private trxField As String

        '''<remarks/>
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Trx() As String
            Get
                Return Me.trxField
            End Get
            Set
                Me.trxField = value
            End Set
        End Property

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub GetKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetKeyCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the raw response array; nothing is converted until Result is read.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Token
            Get
                Me.RaiseExceptionIfNecessary
                ' Reached only after RaiseExceptionIfNecessary has confirmed the call neither
                ' failed nor was cancelled; element 0 is the Token.
                Return CType(Me.results(0),Token)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub ActivateProductCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateProductCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ActivateProductCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' RaiseExceptionIfNecessary on the line above throws first when the call failed or
                ' was cancelled, so this cast runs only on success.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

End Namespace
