' The web-reference proxy of the department's e-return web service (UploadXMLFile_Form52.asmx).
' Its address is the setting ReturnForm24_FileUpload_UploadXMLFile_Form52 in app.config.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization

Namespace FileUpload

    <WebServiceBinding(Name:="UploadXMLFile_Form52Soap", [Namespace]:="http://tempuri.org/"), DesignerCategory("code")>
    Partial Public Class UploadXMLFile_Form52
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Reads the service address from the application settings when the proxy is built. Each
        ''' call below goes to that address, and ServiceRoundTrip probes the same setting, so the
        ''' connection views time the same endpoint that the uploads use.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = My.Settings.ReturnForm24_FileUpload_UploadXMLFile_Form52
        End Sub

        ''' <summary>
        ''' Each proxy method passes its own name and an argument array to Invoke. Invoke finds the
        ''' method by that name and serializes the array by its parameter list, so the string must
        ''' match the method name and the array must keep the parameter order. Element 0 of the
        ''' returned array is the service's return value, cast here to Boolean. btnUpload_Click
        ''' takes False to mean that a newer tool exists.
        ''' </summary>
        <SoapDocumentMethod("http://tempuri.org/IsUpdatedTool", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function IsUpdatedTool(ByVal TableName As String, ByVal ToolVersion As String) As Boolean
            Return CType(Me.Invoke("IsUpdatedTool", New Object() {TableName, ToolVersion})(0), Boolean)
        End Function

        ''' <summary>
        ''' btnUpload_Click stops the whole upload when this returns False for the PAN read from the
        ''' main form.
        ''' </summary>
        <SoapDocumentMethod("http://tempuri.org/IsRegistered", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function IsRegistered(ByVal TinNo As String) As Boolean
            Return CType(Me.Invoke("IsRegistered", New Object() {TinNo})(0), Boolean)
        End Function

        ''' <summary>
        ''' The reply is a "~"-separated string. btnUpload_Click reads part 0 as a receipt number
        ''' and part 1 as "True" or "False".
        ''' </summary>
        <SoapDocumentMethod("http://tempuri.org/IsExistingReturnForm52", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function IsExistingReturnForm52(ByVal TinNo As String, ByVal AssessmentYear As String, ByVal FormName As String) As String
            Return CType(Me.Invoke("IsExistingReturnForm52", New Object() {TinNo, AssessmentYear, FormName})(0), String)
        End Function

        ''' <summary>
        ''' Uploads the main form on a new receipt. The caller treats a reply shorter than 15
        ''' characters as the receipt number and a longer reply as a message.
        ''' </summary>
        <SoapDocumentMethod("http://tempuri.org/New_UploadEReturnFile_Form52", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function New_UploadEReturnFile_Form52(ByVal XMLDoc As XmlNode, ByVal Salt As String, ByVal HashValue As String, ByVal ToolVersion As String, ByVal PanNo As String, ByVal TableName As String, ByVal ColumnName As String, ByVal IsDigitallySigned As Boolean, ByVal ThumbPrint As String, ByVal CN As String, ByVal SerialNo As String) As String
            Return CType(Me.Invoke("New_UploadEReturnFile_Form52", New Object() {XMLDoc, Salt, HashValue, ToolVersion, PanNo, TableName, ColumnName, IsDigitallySigned, ThumbPrint, CN, SerialNo})(0), String)
        End Function

        ''' <summary>
        ''' Uploads the main form onto an existing receipt. The IsValid parameter is a String, so a
        ''' Boolean passed in arrives as its text form.
        ''' </summary>
        <SoapDocumentMethod("http://tempuri.org/New_UploadRemXmlFile_Form52", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function New_UploadRemXmlFile_Form52(ByVal XMLDoc As XmlNode, ByVal ReceiptNo As String, ByVal TableName As String, ByVal ColumnName As String, ByVal ToolVersion As String, ByVal HashValue As String, ByVal Salt As String, ByVal IsValid As String, ByVal IsDigitallySigned As Boolean, ByVal ThumbPrint As String, ByVal CN As String, ByVal SerialNo As String) As String
            Return CType(Me.Invoke("New_UploadRemXmlFile_Form52", New Object() {XMLDoc, ReceiptNo, TableName, ColumnName, ToolVersion, HashValue, Salt, IsValid, IsDigitallySigned, ThumbPrint, CN, SerialNo})(0), String)
        End Function

        ''' <summary>
        ''' btn_registerdc_Click shows whatever string comes back in a message box.
        ''' </summary>
        <SoapDocumentMethod("http://tempuri.org/RegDigitalSign", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function RegDigitalSign(ByVal TinNo As String, ByVal HashValue As String, ByVal Salt As String, ByVal CN As String, ByVal ThumbPrint As String, ByVal IssuerName As String, ByVal SerialNo As String, ByVal ValidFrom As String, ByVal ValidTo As String, ByVal Email As String, ByVal PublicKey As String) As String
            Return CType(Me.Invoke("RegDigitalSign", New Object() {TinNo, HashValue, Salt, CN, ThumbPrint, IssuerName, SerialNo, ValidFrom, ValidTo, Email, PublicKey})(0), String)
        End Function

        ''' <summary>
        ''' btnRptAck_Click looks for a table named "Data" in this DataSet before it prints.
        ''' </summary>
        <SoapDocumentMethod("http://tempuri.org/FC_GetAckReceipt", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function FC_GetAckReceipt(ByVal ReceiptNo As String, ByVal UserID As String, ByVal HashValue As String, ByVal Salt As String) As DataSet
            Return CType(Me.Invoke("FC_GetAckReceipt", New Object() {ReceiptNo, UserID, HashValue, Salt})(0), DataSet)
        End Function

    End Class

End Namespace
