' Part of the application server stand-in: a plain stand-in for the VGIN ortho map service (an
' ArcGIS 9.3 SOAP MapServer) that renders nothing real. It answers the two operations the client
' calls, GetServerInfo and ExportMapImage (a plain image of the asked size), in the XML form the
' client's proxy reads.
Imports System.Drawing

Public Module Vgin

    Private Const Envelope As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
        "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">" &
        "<soap:Body><tns:{0}Response xmlns:tns=""http://www.esri.com/schemas/ArcGIS/9.3"">{1}</tns:{0}Response></soap:Body></soap:Envelope>"

    Public Function Answer(ByVal request As String) As String
        If request.Contains("GetServerInfo") Then
            Return String.Format(Envelope, "GetServerInfo",
                "<Result><tns:DefaultMapDescription><tns:Name>Layers</tns:Name>" &
                "<tns:MapArea xsi:type=""tns:MapExtent""><tns:Extent xsi:type=""tns:EnvelopeN"">" &
                "<XMin>3300000</XMin><YMin>6800000</YMin><XMax>3400000</XMax><YMax>6900000</YMax></tns:Extent></tns:MapArea>" &
                "</tns:DefaultMapDescription><tns:SpatialReference xsi:type=""tns:ProjectedCoordinateSystem"" /></Result>")
        End If
        Dim width As Integer = Integer.Parse(Regex.Match(request, "<ImageWidth>(\d+)</ImageWidth>").Groups(1).Value)
        Dim height As Integer = Integer.Parse(Regex.Match(request, "<ImageHeight>(\d+)</ImageHeight>").Groups(1).Value)
        Dim image As New MemoryStream()
        Using plain As New Bitmap(width, height), g As Graphics = Graphics.FromImage(plain)
            g.Clear(Color.FromArgb(120, 140, 100))
            plain.Save(image, Imaging.ImageFormat.Jpeg)
        End Using
        Return String.Format(Envelope, "ExportMapImage",
            String.Format("<Result><ImageData>{0}</ImageData><ImageHeight>{1}</ImageHeight><ImageWidth>{2}</ImageWidth></Result>",
                          Convert.ToBase64String(image.ToArray()), height, width))
    End Function

End Module
