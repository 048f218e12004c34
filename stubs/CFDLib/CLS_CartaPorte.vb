' Stands in for the outside library CFDLib (CFDLib.Bussines.Complementos.CLS_CartaPorte), which cannot be had.
Imports System.Xml
Imports System.Xml.Serialization
Imports CFDLib.Entities.Complementos

Namespace CFDLib.Bussines.Complementos

    ''' <summary>
    ''' Reads the Carta Porte complement (1.0, 2.0, 3.0 or 3.1) of a CFDI.
    ''' </summary>
    Public Class CLS_CartaPorte

        ''' <summary>
        ''' Finds the Carta Porte element inside cfdi:Complemento and deserialises it into the root
        ''' class of its version (chosen by its XML namespace). Version is its Version attribute.
        ''' Gives Nothing when the CFDI has no Carta Porte complement; malformed XML throws.
        ''' </summary>
        Public Function GetCartaPorte(xml As String) As CLS_CartaPorte_Info
            Dim doc As New XmlDocument()
            doc.LoadXml(xml)
            For Each node As XmlElement In doc.DocumentElement.SelectNodes("*[local-name()='Complemento']/*[local-name()='CartaPorte']")
                Dim info As New CLS_CartaPorte_Info With {.Version = node.GetAttribute("Version")}
                Select Case node.NamespaceURI
                    Case "http://www.sat.gob.mx/CartaPorte" : info.CartaPorte10 = Deserialize(node, GetType(CartaPorte.CartaPorte))
                    Case "http://www.sat.gob.mx/CartaPorte20" : info.CartaPorte20 = Deserialize(node, GetType(CartaPorte20.CartaPorte))
                    Case "http://www.sat.gob.mx/CartaPorte30" : info.CartaPorte30 = Deserialize(node, GetType(CartaPorte30.CartaPorte))
                    Case "http://www.sat.gob.mx/CartaPorte31" : info.CartaPorte31 = Deserialize(node, GetType(CartaPorte31.CartaPorte))
                    Case Else : Continue For
                End Select
                Return info
            Next
            Return Nothing
        End Function

        ' The entity classes carry no XML namespace: every element of the tree takes the complement's.
        Private Shared Function Deserialize(node As XmlElement, type As Type) As Object
            Return New XmlSerializer(type, node.NamespaceURI).Deserialize(New XmlNodeReader(node))
        End Function

    End Class

End Namespace
