' Reads three values from XML files under an extracted archive folder: an interface IP from
' kliconfig.xml, a network archive path from RobotData.xml and a parameter CRC from sctlcrc.xml.
' The constructor calls the three readers in that order and stores their results in public fields.
' An exception from any reader is swallowed, so that field and the ones after it stay Nothing.
' Each reader finds its element with xmlSetElement and otherwise returns a fixed "not found" text.
Imports System.IO
Imports System.Xml


Public Class ProfibusProperties


    Private mUnzippedPath As String
    Public mIp As String
    Public mNetworkArchivPath As String
    Public mSafetyInfoCrc As String

    Public Sub New(aunzippedPath As String)
        mUnzippedPath = aunzippedPath
        Try
            mIp = getIp()
            mNetworkArchivPath = getNetworkArchivPath
            mSafetyInfoCrc = getSafetyInfoCrc()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads forward only, to the next element with this name anywhere after the current position,
    ''' not just among children; returns False at document end.
    ''' </summary>
    Private Function xmlSetElement(ByRef areader As XmlTextReader, elementName As String) As Boolean
        While areader.Read()
            If areader.NodeType = XmlNodeType.Element _
                AndAlso areader.Name = elementName Then

                areader.MoveToElement()
                Return True
            End If
        End While

        Return False
    End Function
    Public Function getIp() As String
        Dim result As String = "Ip nicht gefunden"
        Dim fileName As String = System.IO.Path.Combine(mUnzippedPath, "C\KRC\Roboter\Rdc\kliconfig.xml")
        Dim reader As New XmlTextReader(fileName)
        Try

        ' Each element must follow the previous one in document order; the first IfConfig after a
        ' VirtualNetworkDevice supplies the Ip attribute.
        If xmlSetElement(reader, "KagaConfig") _
            AndAlso xmlSetElement(reader, "BusConfig") _
            AndAlso xmlSetElement(reader, "PhysicalNetworkDevice") _
            AndAlso xmlSetElement(reader, "VirtualNetworkDevice") _
            AndAlso xmlSetElement(reader, "IfConfig") _
            AndAlso reader.MoveToAttribute("Ip") Then

            result = reader.ReadContentAsString()
        End If

        Finally
            ' Runs even when reading malformed XML throws, so the file is released before the
            ' exception reaches the constructor.
            reader.Close()
        End Try
        Return result
    End Function
    Public Function getNetworkArchivPath() As String


        Dim result As String = "Netzwerk Archivpfad nicht gefunden"

        Dim fileName As String = Path.Combine(mUnzippedPath, "C\KRC\Roboter\Rdc\RobotData.xml")

        Dim reader As New XmlTextReader(fileName)
        Try

        If xmlSetElement(reader, "RdcConfiguration") _
            AndAlso reader.MoveToAttribute("NetworkArchivePath") Then

            result = reader.ReadContentAsString()
        End If

        Finally
            reader.Close()
        End Try

        Return result

    End Function
    Private Function getSafetyInfoCrc() As String
        Dim result As String = "Crc nicht gefunden"
        Dim fileName As String = Path.Combine(mUnzippedPath, "C\KRC\Roboter\Config\User\Common\sctlcrc.xml")
        Dim reader As New XmlTextReader(fileName)
        Try
        If xmlSetElement(reader, "SafetyInfo") _
            AndAlso reader.MoveToAttribute("ParameterCrc") Then

            result = reader.ReadContentAsString
        End If

        Finally
            reader.Close()
        End Try
        Return result

    End Function
End Class
