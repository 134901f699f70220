' Client for one remote SOAP operation that takes a ListType choice, Subject or Sender, and
' returns a DataSet. It offers a blocking call and an event-based asynchronous call. The endpoint
' address is read from application settings at construction. A flag shared by Url and
' UseDefaultCredentials lets default credentials picked automatically for a localhost address be
' dropped when the address moves elsewhere, while an explicit caller choice is kept. Asynchronous
' completion goes through a single cached callback that raises GetListCompleted with a typed event
' argument.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace bounceinfo

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="bounceinfoSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class bounceinfo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Built on the first asynchronous call and reused afterwards.
        ''' </summary>
        Private GetListOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while the credential choice was made automatically for a local starting
        ''' address.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        '''<remarks/>
        Public Sub New()
            MyBase.New()
            ' Runs the shadowed Url setter, so the local-address rule applies from the first
            ' assignment.
            Me.Url = Global.Garmeria.My.MySettings.Default.Garmeria_bounceinfo_bounceinfo
            If (Me.IsLocalFileSystemWebService(Me.Url) = True) Then
                Me.UseDefaultCredentials = True
                ' Must come after the previous line, whose setter marks the choice as explicit;
                ' this resets it to automatic so a later non-local Url can undo it.
                Me.useDefaultCredentialsSetExplicitly = False
            Else
                ' A non-local starting address hands the credential choice to the caller, and
                ' later Url changes never alter it.
                Me.useDefaultCredentialsSetExplicitly = True
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set(ByVal value As String)
                ' Credentials are dropped only when moving from a local address to a non-local one
                ' while the choice is still automatic. For example, localhost:8080 to a remote
                ' host clears them, but localhost:8080 to localhost:8081 does not.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = True) _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = False)) _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = False)) Then
                    MyBase.UseDefaultCredentials = False
                End If
                MyBase.Url = value
            End Set
        End Property

        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set(ByVal value As Boolean)
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = True
            End Set
        End Property

        '''<remarks/>
        Public Event GetListCompleted As GetListCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetList(ByVal ListType As ListType) As System.Data.DataSet
            ' The enum value is sent as the single argument; element 0 of the response array is
            ' the DataSet.
            Dim results() As Object = Me.Invoke("GetList", New Object() {ListType})
            Return CType(results(0), System.Data.DataSet)
        End Function

        '''<remarks/>
        Public Overloads Sub GetListAsync(ByVal ListType As ListType)
            Me.GetListAsync(ListType, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub GetListAsync(ByVal ListType As ListType, ByVal userState As Object)
            If (Me.GetListOperationCompleted Is Nothing) Then
                Me.GetListOperationCompleted = AddressOf Me.OnGetListOperationCompleted
            End If
            ' Returns at once; the DataSet arrives later through GetListCompleted, and userState
            ' identifies the call for the event and for CancelAsync.
            Me.InvokeAsync("GetList", New Object() {ListType}, Me.GetListOperationCompleted, userState)
        End Sub

        Private Sub OnGetListOperationCompleted(ByVal arg As Object)
            ' Tests the hidden backing field of GetListCompleted so nothing is built when no
            ' handler is attached.
            If (Not (Me.GetListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListCompleted(Me, New GetListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing) _
                        OrElse (url Is String.Empty)) Then
                Return False
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024) _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return True
            End If
            Return False
        End Function
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Enum ListType

        '''<remarks/>
        Subject

        '''<remarks/>
        Sender
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")> _
    Public Delegate Sub GetListCompletedEventHandler(ByVal sender As Object, ByVal e As GetListCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw response values kept until Result is read.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary()
                ' Reached only after RaiseExceptionIfNecessary has confirmed the call neither
                ' failed nor was cancelled.
                Return CType(Me.results(0), System.Data.DataSet)
            End Get
        End Property
    End Class

End Namespace
