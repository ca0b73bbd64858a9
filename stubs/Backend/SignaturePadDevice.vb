' Stand-in for the signature pad device: answers a request with a small image of the request's Variable (the participant's name) on a signature line
' and with the request's own choices.
Imports System.Drawing.Imaging
Imports System.IO
Imports TALMEBEX.Services.SystemAdministration
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SignatureCaptureController.Interface.BusinessEntities
Imports TALMEBEX.SignatureCaptureController.Interface.Services

Public Class SignaturePadDevice
    Implements ISignatureCaptureService

    Private ReadOnly _systemAdminClinicService As ISystemAdminClinicService

    Public Sub New(ByVal systemAdminClinicService As ISystemAdminClinicService)
        _systemAdminClinicService = systemAdminClinicService
    End Sub

    ''' <summary>
    ''' The person type is the request's second choice (the head of household) when present, else its first non-empty one.
    ''' </summary>
    Public Function GetSignature(ByVal request As SignatureRequest) As SignatureResponse Implements ISignatureCaptureService.GetSignature
        Dim padText As SignaturePadDatasetEntity = _systemAdminClinicService.GetSignaturePadTextByCode(request.SignatureType, request.LanguageCd)
        Dim choices As List(Of String) = If(request.PersonType, New List(Of String))
        Dim personType As String = If(choices.Count > 1 AndAlso Not String.IsNullOrEmpty(choices(1)), choices(1), choices.FirstOrDefault(Function(c) Not String.IsNullOrEmpty(c)))
        Using image As New Bitmap(240, 60), stream As New MemoryStream
            Using g As Graphics = Graphics.FromImage(image), font As New Font(FontFamily.GenericSansSerif, 12)
                g.Clear(Color.White)
                g.DrawString(request.Variable, font, Brushes.Black, 8, 12)
                g.DrawLine(Pens.Black, 8, 48, 232, 48)
            End Using
            image.Save(stream, ImageFormat.Png)
            Return New SignatureResponse With {.ImageCapture = stream.ToArray(), .PersonType = personType, .ReasonCode = Nothing,
                .SignaturePadText = padText.SignaturePadText, .SPP_ID = padText.SPP_ID, .ErrorMessage = String.Empty}
        End Using
    End Function

End Class
