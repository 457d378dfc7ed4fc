Imports System.Xml
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

Public Class VALLAREX_Serializer

    Public Shared Sub Serialize(Of T)(ByVal compression As Boolean, ByVal path As String, ByVal instance As T)

        Try
            Dim st As Stream = New FileStream(path, FileMode.OpenOrCreate)
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            If compression Then
                st = New IO.Compression.GZipStream(st, System.IO.Compression.CompressionMode.Compress)
            End If
            bf.Serialize(st, instance)
            st.Close()

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Public Shared Sub Serialize(Of T)(ByVal path As String, ByVal instance As T)

        Serialize(Of T)(False, path, instance)

    End Sub

    Public Shared Function DeSerialize(Of T)(ByVal compression As Boolean, ByVal path As String, ByVal defaultInstance As T) As T

        Try
            If Not File.Exists(path) Then
                Return defaultInstance
            End If
            Dim st As Stream = New FileStream(path, FileMode.OpenOrCreate)
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            If compression Then
                st = New IO.Compression.GZipStream(st, System.IO.Compression.CompressionMode.Decompress)
            End If
            Dim ret As T = bf.Deserialize(st)
            st.Close()
            Return ret

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Public Shared Function DeSerialize(Of T)(ByVal path As String, ByVal defaultInstance As T) As T
        Return DeSerialize(Of T)(False, path, defaultInstance)
    End Function

    Public Shared Function DeSerialize(Of T As New)(ByVal path As String) As T

        Return DeSerialize(Of T)(path, Activator.CreateInstance(Of T)())

    End Function

    Public Shared Function DeSerialize(Of T As New)(ByVal compression As Boolean, ByVal path As String) As T

        Return DeSerialize(Of T)(compression, path, Activator.CreateInstance(Of T)())

    End Function

    Public Class XML

        Public Shared Sub Serialize(ByVal path As String, ByVal instance As Object)

            Try
                Dim xs As New System.Xml.Serialization.XmlSerializer(instance.GetType())
                Dim writer As StreamWriter = New StreamWriter(path)
                xs.Serialize(writer, instance)

                writer.Flush()
                writer.Close()

            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.Message, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        Public Shared Function DeSerialize(Of T)(ByVal path As String, ByVal defaultinstance As T) As T

            Try
                If Not File.Exists(path) Then
                    Return defaultinstance
                End If
                Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(T))
                Dim reader As StreamReader = New StreamReader(path)
                Dim rval As T = CType(xs.Deserialize(reader), T)

                reader.Close()
                Return rval

            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.Message, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Function

        Public Shared Function DeSerialize(Of T As New)(ByVal path As String) As T

            Return DeSerialize(Of T)(path, Activator.CreateInstance(Of T)())

        End Function

        Public Class Aid

            Public Shared Function NodeToRectangleF(ByVal node As XmlNode) As RectangleF

                Dim att As XmlAttribute
                Dim h, w, x, y As Single
                For Each att In node.Attributes
                    If att.Name = "X" Then x = CSng(att.Value)
                    If att.Name = "Y" Then y = CSng(att.Value)
                    If att.Name = "Width" Then w = CSng(att.Value)
                    If att.Name = "Height" Then h = CSng(att.Value)
                Next
                Dim ret As New RectangleF(x, y, w, h)
                Return ret

            End Function

            Public Shared Function NodeToRectangle(ByVal node As XmlNode) As Rectangle

                Dim att As XmlAttribute
                Dim h, w, x, y As Integer
                For Each att In node.Attributes
                    If att.Name = "X" Then x = CInt(att.Value)
                    If att.Name = "Y" Then y = CInt(att.Value)
                    If att.Name = "Width" Then w = CInt(att.Value)
                    If att.Name = "Height" Then h = CInt(att.Value)
                Next
                Dim ret As New Rectangle(x, y, w, h)
                Return ret

            End Function

            Public Shared Function NodeToPointF(ByVal node As XmlNode) As PointF

                Dim att As XmlAttribute
                Dim x, y As Single
                For Each att In node.Attributes
                    If att.Name = "X" Then x = CSng(att.Value)
                    If att.Name = "Y" Then y = CSng(att.Value)
                Next
                Dim ret As New PointF(x, y)
                Return ret

            End Function

            Public Shared Function NodeToPoint(ByVal node As XmlNode) As Point

                Dim att As XmlAttribute
                Dim x, y As Single
                For Each att In node.Attributes
                    If att.Name = "X" Then x = CSng(att.Value)
                    If att.Name = "Y" Then y = CSng(att.Value)
                Next
                Dim ret As New Point(CInt(x), CInt(y))
                Return ret

            End Function

            Public Shared Function NodeToSizeF(ByVal node As XmlNode) As SizeF

                Dim att As XmlAttribute
                Dim w, h As Single
                For Each att In node.Attributes

                    If att.Name = "Width" Then w = CSng(att.Value)
                    If att.Name = "Height" Then h = CSng(att.Value)

                Next
                Dim ret As New SizeF(w, h)

                Return ret

            End Function

            Public Shared Function NodeToSize(ByVal node As XmlNode) As Size

                Dim att As XmlAttribute
                Dim w, h As Single
                For Each att In node.Attributes

                    If att.Name = "Width" Then w = CSng(att.Value)
                    If att.Name = "Height" Then h = CSng(att.Value)

                Next
                Dim ret As New Size(CInt(w), CInt(h))

                Return ret

            End Function

            Public Shared Function NodeToFont(ByVal node As XmlNode) As Font

                Dim Name As String = GetAttribute(node, "Name").Value
                Dim Size As Single = CSng(GetAttribute(node, "Size").Value)
                Dim Style As FontStyle = CInt([Enum].Parse(GetType(FontStyle), GetAttribute(node, "Style").Value))
                Return New Font(Name, Size, Style)

            End Function

            Public Shared Function NodeToImage(ByVal node As XmlNode) As Image

                If node.InnerText = "" Then Return Nothing
                Dim b As Byte() = Convert.FromBase64String(node.InnerText)
                Dim stream As New MemoryStream(b)
                Return Image.FromStream(stream)

            End Function

            Public Shared Function Base64ToImage(ByVal value As String) As Image

                If value = "" Then Return Nothing
                Dim b As Byte() = Convert.FromBase64String(value)
                Dim stream As New MemoryStream(b)
                Return Image.FromStream(stream)

            End Function

            Public Shared Function ImageToBase64(ByVal img As Image) As String

                Dim ret As String = ""
                If img IsNot Nothing Then
                    Dim backImage As MemoryStream = New MemoryStream()
                    img.Save(backImage, Imaging.ImageFormat.Png)
                    ret = Convert.ToBase64String(backImage.GetBuffer())
                End If
                Return ret

            End Function

            Public Shared Function NodeToString(ByVal node As XmlNode) As String

                Return node.InnerText

            End Function

            Public Shared Function NodeToEnum(ByVal node As XmlNode, ByVal enumtype As Type) As Object

                Return System.Enum.Parse(enumtype, node.InnerText)

            End Function

            Public Shared Function NodeToDouble(ByVal node As XmlNode) As Double

                Return CDbl(node.InnerText)

            End Function

            Public Shared Function NodeToSingle(ByVal node As XmlNode) As Single

                Return CSng(node.InnerText)

            End Function

            Public Shared Function NodeToInteger(ByVal node As XmlNode) As Integer

                Return CInt(node.InnerText)

            End Function

            Public Shared Function NodeToBoolean(ByVal node As XmlNode) As Boolean

                Return CBool(node.InnerText)

            End Function

            Public Shared Function NodeToColor(ByVal node As XmlNode) As Color

                Dim a, r, g, b As Integer
                For Each att As XmlAttribute In node.Attributes
                    If att.Name = "A" Then a = CInt(CSng(att.Value))
                    If att.Name = "R" Then r = CInt(CSng(att.Value))
                    If att.Name = "G" Then g = CInt(CSng(att.Value))
                    If att.Name = "B" Then b = CInt(CSng(att.Value))
                Next

                Return Color.FromArgb(a, r, g, b)

            End Function

            Public Shared Function ToNode(ByVal value As Boolean, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                ret.AppendChild(doc.CreateTextNode(value.ToString))
                Return ret

            End Function

            Public Shared Function ToNode(ByVal p As RectangleF, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                Dim att As XmlAttribute
                ret = doc.CreateElement(name)

                att = doc.CreateAttribute("X")
                att.Value = p.X.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Y")
                att.Value = p.Y.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Width")
                att.Value = p.Width.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Height")
                att.Value = p.Height.ToString
                ret.Attributes.Append(att)

                Return ret

            End Function

            Public Shared Function ToNode(ByVal p As Rectangle, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                Dim att As XmlAttribute
                ret = doc.CreateElement(name)

                att = doc.CreateAttribute("X")
                att.Value = p.X.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Y")
                att.Value = p.Y.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Width")
                att.Value = p.Width.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Height")
                att.Value = p.Height.ToString
                ret.Attributes.Append(att)

                Return ret

            End Function

            Public Shared Function ToNode(ByVal p As PointF, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                Dim att As XmlAttribute
                ret = doc.CreateElement(name)

                att = doc.CreateAttribute("X")
                att.Value = p.X.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Y")
                att.Value = p.Y.ToString
                ret.Attributes.Append(att)

                Return ret

            End Function

            Public Shared Function ToNode(ByVal p As Font, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)

                Dim att_Name As XmlAttribute = ToAttribute(p.Name, "Name", doc)
                Dim att_Size As XmlAttribute = ToAttribute(p.Size, "Size", doc)
                Dim att_Style As XmlAttribute = ToAttribute(p.Style.ToString, "Style", doc)

                ret.Attributes.Append(att_Name)
                ret.Attributes.Append(att_Size)
                ret.Attributes.Append(att_Style)

                Return ret

            End Function

            Public Shared Function ToNode(ByVal p As Point, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                Dim att As XmlAttribute
                ret = doc.CreateElement(name)

                att = doc.CreateAttribute("X")
                att.Value = p.X.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Y")
                att.Value = p.Y.ToString
                ret.Attributes.Append(att)

                Return ret

            End Function

            Public Shared Function ToNode(ByVal bmp As Image, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                If bmp IsNot Nothing Then
                    Dim backImage As MemoryStream = New MemoryStream()
                    bmp.Save(backImage, Imaging.ImageFormat.Png)
                    ret.InnerText = Convert.ToBase64String(backImage.GetBuffer())
                End If
                Return ret

            End Function

            Public Shared Function ToNode(ByVal s As SizeF, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                Dim att As XmlAttribute
                ret = doc.CreateElement(name)

                att = doc.CreateAttribute("Width")
                att.Value = s.Width.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Height")
                att.Value = s.Height.ToString
                ret.Attributes.Append(att)

                Return ret

            End Function

            Public Shared Function ToNode(ByVal s As Size, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                Dim att As XmlAttribute
                ret = doc.CreateElement(name)

                att = doc.CreateAttribute("Width")
                att.Value = s.Width.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("Height")
                att.Value = s.Height.ToString
                ret.Attributes.Append(att)

                Return ret

            End Function

            Public Shared Function ToNode(ByVal value As String, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                If value <> "" Then ret.AppendChild(doc.CreateTextNode(value))
                Return ret

            End Function

            Public Shared Function ToNode(ByVal enumtype As Type, ByVal value As Object, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                If value IsNot Nothing Then
                    Dim s As String = [Enum].GetName(enumtype, value)
                    ret.AppendChild(doc.CreateTextNode(s))
                End If
                Return ret

            End Function

            Public Shared Function ToNode(ByVal value As Integer, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                ret.AppendChild(doc.CreateTextNode(value.ToString))
                Return ret

            End Function

            Public Shared Function ToNode(ByVal value As Byte, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                ret.AppendChild(doc.CreateTextNode(value.ToString))
                Return ret

            End Function

            Public Shared Function ToNode(ByVal value As Double, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                ret.AppendChild(doc.CreateTextNode(value.ToString))
                Return ret

            End Function

            Public Shared Function ToNode(ByVal c As Color, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                Dim att As XmlAttribute
                ret = doc.CreateElement(name)

                att = doc.CreateAttribute("A")
                att.Value = c.A.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("R")
                att.Value = c.R.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("G")
                att.Value = c.G.ToString
                ret.Attributes.Append(att)

                att = doc.CreateAttribute("B")
                att.Value = c.B.ToString
                ret.Attributes.Append(att)

                Return ret

            End Function

            Public Shared Function AttributeToString(ByVal att As XmlAttribute) As String
                Return att.Value
            End Function

            Public Shared Function ToAttribute(ByVal value As String, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlAttribute
                ret = doc.CreateAttribute(name)
                ret.Value = value
                Return ret

            End Function

            Public Shared Function ToAttribute(ByVal value As Boolean, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlAttribute
                ret = doc.CreateAttribute(name)
                ret.Value = value.ToString
                Return ret

            End Function

            Public Shared Function ToAttribute(ByVal value As Integer, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlAttribute
                ret = doc.CreateAttribute(name)
                ret.Value = value.ToString
                Return ret

            End Function

            Public Shared Function ToAttribute(ByVal value As Double, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlAttribute
                ret = doc.CreateAttribute(name)
                ret.Value = value.ToString
                Return ret

            End Function

            Public Shared Function GetEmptyNode(ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                Return ret

            End Function

            Public Shared Function GetAttribute(ByVal node As XmlNode, ByVal name As String) As XmlAttribute

                For Each att As XmlAttribute In node.Attributes
                    Select Case att.Name
                        Case name : Return att
                    End Select
                Next
                Return Nothing

            End Function

        End Class

    End Class

End Class
