' Writes request and response payloads for one contractor service and partner to flow files, one
' file per direction, when flow logging is on. Each Trace method builds a flow id from the
' direction and an optional booker request id. WriteFlow then turns the payload into text, names
' the file from the flow id and a GBDate timestamp, and hands it to the shared LogFlowWriter.
' Files land under the service's folder in a subfolder named company-code-requestId.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports GBasic
Imports GDta
Imports GDta.GDTAPersist

Public Class LogFlowLogger

    Private ReadOnly _service As GDta.GDeclaration.EContractorService
    Private ReadOnly _writer As LogFlowWriter
    Private ReadOnly _partner As GPartner

    Public Sub New(service As GDta.GDeclaration.EContractorService, partner As GPartner, writer As LogFlowWriter)
        _service = service
        _writer = writer
        _partner = partner
    End Sub

    Public ReadOnly Property Active As Boolean
        Get
            Return _writer.Active
        End Get
    End Property

    Public Sub TraceFromBookerFlow(requestId As String, o As Object)
        If Active Then
            TraceFromBookerFlow(requestId, String.Empty, o)
        End If
    End Sub

    Public Sub TraceFromBookerFlow(requestId As String, bookerRequestId As String, o As Object)
        If Active Then
            Dim flowId As String = "FromBooker"
            ' An empty booker request id leaves the flow id as plain "FromBooker"; "R1" gives
            ' "FromBooker-R1".
            If Not String.IsNullOrEmpty(bookerRequestId) Then flowId &= "-" & bookerRequestId
            WriteFlow(requestId, flowId, o)
        End If
    End Sub

    Public Sub TraceToBookerFlow(requestId As String, o As Object)
        If Active Then
            TraceToBookerFlow(requestId, String.Empty, o)
        End If
    End Sub

    Public Sub TraceToBookerFlow(requestId As String, bookerRequestId As String, o As Object)
        If Active Then
            Dim flowId As String = "ToBooker"
            If Not String.IsNullOrEmpty(bookerRequestId) Then flowId &= "-" & bookerRequestId
            WriteFlow(requestId, flowId, o)
        End If
    End Sub

    Public Sub TraceFromVendorFlow(requestId As String, o As Object)
        If Active Then
            WriteFlow(requestId, "FromVendor", o)
        End If
    End Sub


    Public Sub TraceToVendorFlow(requestId As String, o As Object)
        If Active Then
            WriteFlow(requestId, "ToVendor", o)
        End If
    End Sub

    Private Sub WriteFlow(requestId As String, flowId As String, o As Object)
        Dim str As String
        If TypeOf o Is String Then
            ' Strings are written as they are; other objects are written as XML.
            str = o.ToString
        Else
            str = Serialize(o)
        End If
        ' Two writes with the same flow id and timestamp append to the same file.
        Dim fileName As String = String.Concat(flowId, "-", New GBDate().DateTimeFormatStringDB, ".xml")
        _writer.WriteFlow(LogHelper.GetServiceName(_service), GetPartnerRequestId(requestId), fileName, str)
    End Sub

    Private Function GetPartnerRequestId(requestId As String) As String
        Return String.Format("{0}-{1}-{2}", _partner.CompanyCode, _partner.Code, requestId)
    End Function


    Private Shared Function Serialize(obj As Object) As String
        If obj Is Nothing Then Return String.Empty

        Try
            Dim stream As New MemoryStream()
            Dim writer As New XmlTextWriter(stream, Encoding.UTF8)

            Dim serializer As New XmlSerializer(obj.GetType)
            serializer.Serialize(writer, obj)

            Dim xmlString As String = New UTF8Encoding().GetString(stream.ToArray)
            ' Drops a leading character that Asc reports as 63, the code of '?', which is how the
            ' byte-order mark emitted by the UTF-8 writer comes out.
            If Asc(Left(xmlString, 1)) = 63 Then xmlString = Mid(xmlString, 2)
            Return xmlString
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
