Imports System.Xml
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Saves objects to files and reads them back, either with the binary formatter, optionally wrapped
''' in GZip, or with the XML serializer. It also offers helpers that turn drawing types, fonts,
''' images, enums and numbers into XML elements and attributes, and back again. The file methods
''' catch their exceptions and show them in a message box titled with the product name. When the
''' file is missing or reading fails, the readers return a default instance. Binary reading goes
''' through a private binder that collects the allowed types from the requested type before any
''' object is made. The Aid readers look up the same attribute names (X, Y, Width, Height, A, R, G,
''' B, Name, Size, Style) that the ToNode writers create.
''' </summary>
Public Class VALLAREX_Serializer

    Public Shared Sub Serialize(Of T)(ByVal compression As Boolean, ByVal path As String, ByVal instance As T)

        Dim st As Stream = Nothing
        Try
            ' FileMode.Create truncates an existing file or makes a new one, so the old contents
            ' are gone before serialization starts.
            st = New FileStream(path, FileMode.Create)
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            If compression Then
                ' The GZip stream wraps the file stream and replaces st. The Close in Finally
                ' therefore reaches the GZip stream, which writes its final compressed block and
                ' then closes the file beneath it.
                st = New IO.Compression.GZipStream(st, System.IO.Compression.CompressionMode.Compress)
            End If
            ' Any serialization failure lands in the Catch below, for example an object in the
            ' graph whose type is not marked serializable.
            bf.Serialize(st, instance)

        Catch ex As Exception
            ' The error is shown rather than rethrown, so a caller cannot tell from this method
            ' whether the write succeeded.
            Windows.Forms.MessageBox.Show(ex.Message, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' st is still Nothing only when the FileStream constructor itself threw; in every
            ' other case the outermost stream is closed here.
            If st IsNot Nothing Then st.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes uncompressed. Such files must be read back with compression False, because the reader
    ''' does not detect the GZip header on its own.
    ''' </summary>
    Public Shared Sub Serialize(Of T)(ByVal path As String, ByVal instance As T)

        Serialize(Of T)(False, path, instance)

    End Sub

    ''' <summary>
    ''' The compression flag must match the one used when writing. A mismatch throws inside the Try,
    ''' so the error is shown and defaultInstance is returned.
    ''' </summary>
    Public Shared Function DeSerialize(Of T)(ByVal compression As Boolean, ByVal path As String, ByVal defaultInstance As T) As T

        Dim st As Stream = Nothing
        Try
            ' A missing file is not treated as an error: the default comes back without any
            ' message.
            If Not File.Exists(path) Then
                Return defaultInstance
            End If
            st = New FileStream(path, FileMode.OpenOrCreate)
            ' The binder limits which types the formatter may create to those reachable from T, as
            ' collected by TypeBinder.Add.
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter With {.Binder = New TypeBinder(GetType(T))}
            If compression Then
                ' Decompress mirrors the wrap done in Serialize. An uncompressed file read this
                ' way fails with an invalid-data error that the Catch handles.
                st = New IO.Compression.GZipStream(st, System.IO.Compression.CompressionMode.Decompress)
            End If
            ' Deserialize returns Object, and the implicit conversion to T relies on late-bound
            ' conversion. A graph of another type throws inside the Try and ends in the Catch.
            Return bf.Deserialize(st)

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return defaultInstance
        Finally
            ' Finally runs after Deserialize has completed, so the stream is closed only once the
            ' returned object is fully built.
            If st IsNot Nothing Then st.Close()
        End Try

    End Function

    Public Shared Function DeSerialize(Of T)(ByVal path As String, ByVal defaultInstance As T) As T
        Return DeSerialize(Of T)(False, path, defaultInstance)
    End Function

    ''' <summary>
    ''' The default is created with Activator before the file is read, so one instance is made and
    ''' thrown away even when reading succeeds. T needs a public parameterless constructor.
    ''' </summary>
    Public Shared Function DeSerialize(Of T As New)(ByVal path As String) As T

        Return DeSerialize(Of T)(path, Activator.CreateInstance(Of T)())

    End Function

    ''' <summary>
    ''' Same as the overload above, but it passes the compression flag through to the reader.
    ''' </summary>
    Public Shared Function DeSerialize(Of T As New)(ByVal compression As Boolean, ByVal path As String) As T

        Return DeSerialize(Of T)(compression, path, Activator.CreateInstance(Of T)())

    End Function

    ''' <summary>
    ''' Lets the binary formatter make only the types that the expected type is built of: the
    ''' type itself, its base types, generic arguments, array elements and serialized fields.
    ''' </summary>
    Private Class TypeBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' Keyed by full type name without the assembly name. BindToType looks types up by typeName
        ''' only, so the requested assembly does not matter for types in this set.
        ''' </summary>
        Private ReadOnly _Types As New Dictionary(Of String, Type)

        ''' <summary>
        ''' The whole allowed set is built once here from the expected type, before any
        ''' deserialization begins.
        ''' </summary>
        Public Sub New(ByVal expected As Type)
            Add(expected)
        End Sub

        ''' <summary>
        ''' Walks the type graph recursively. The ContainsKey check stops cycles: a tree type with a
        ''' field of its own type is added once and the walk ends there. Types whose FullName is
        ''' Nothing, such as open generic parameters, are skipped. Example: for List(Of Point) the
        ''' walk adds the list type, then Object as its base, then Point as its generic argument,
        ''' then the types of the list's private fields, such as the Point array and Int32.
        ''' </summary>
        Private Sub Add(ByVal t As Type)
            If t Is Nothing OrElse t.FullName Is Nothing OrElse _Types.ContainsKey(t.FullName) Then Return
            _Types(t.FullName) = t
            ' BaseType is Nothing for Object and for interfaces, and the guard above handles that.
            Add(t.BaseType)
            ' GetElementType is Nothing for non-array types, so only arrays add anything here.
            Add(t.GetElementType())
            For Each arg As Type In t.GetGenericArguments()
                Add(arg)
            Next
            ' DeclaredOnly is combined with the BaseType walk so that private fields of base
            ' classes are reached too. GetFields on the derived type alone would not return those
            ' inherited private fields.
            For Each f As Reflection.FieldInfo In t.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                ' Fields marked NonSerialized are never written by the formatter, so their types
                ' are not needed when reading.
                If Not f.IsNotSerialized Then Add(f.FieldType)
            Next
        End Sub

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim ret As Type = Nothing
            ' An exact full-name match returns the type collected by Add.
            If _Types.TryGetValue(typeName, ret) Then Return ret
            ' A generic helper of the core library over allowed types, such as a dictionary's comparer.
            If assemblyName = GetType(Object).Assembly.FullName Then ret = GetType(Object).Assembly.GetType(typeName)
            ' Only constructed generic core-library types pass, and only when every generic
            ' argument is already in the set. For example, a string comparer type passes when
            ' String was collected. Any other name throws, and DeSerialize shows that type name
            ' and returns its default.
            If ret Is Nothing OrElse Not ret.IsGenericType OrElse Not Array.TrueForAll(ret.GetGenericArguments(), AddressOf _Types.ContainsValue) Then Throw New Runtime.Serialization.SerializationException(typeName)
            Return ret
        End Function

    End Class

    Public Class XML

        ''' <summary>
        ''' The XmlSerializer is built from the runtime type, so a derived instance is written as
        ''' its own type, and the reader's T must match it. A Nothing instance throws at GetType
        ''' inside the Try.
        ''' </summary>
        Public Shared Sub Serialize(ByVal path As String, ByVal instance As Object)

            Dim writer As StreamWriter = Nothing
            Try
                Dim xs As New System.Xml.Serialization.XmlSerializer(instance.GetType())
                ' StreamWriter(path) overwrites any existing file.
                writer = New StreamWriter(path)
                xs.Serialize(writer, instance)

                writer.Flush()

            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.Message, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' writer is Nothing when the serializer constructor or the StreamWriter
                ' constructor threw, so there is nothing to close.
                If writer IsNot Nothing Then writer.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Unlike Serialize, the serializer is built from T. The file's root element must therefore
        ''' match T, or Deserialize throws and the default is returned.
        ''' </summary>
        Public Shared Function DeSerialize(Of T)(ByVal path As String, ByVal defaultinstance As T) As T

            Dim reader As StreamReader = Nothing
            Try
                If Not File.Exists(path) Then
                    Return defaultinstance
                End If
                Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(T))
                reader = New StreamReader(path)
                ' CType fails only when the XML was written for a type that differs from T; that
                ' failure is caught below like any other.
                Return CType(xs.Deserialize(reader), T)

            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.Message, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return defaultinstance
            Finally
                If reader IsNot Nothing Then reader.Close()
            End Try

        End Function

        ''' <summary>
        ''' The default is made with Activator before reading, so T needs a public parameterless
        ''' constructor, and the instance is discarded when reading succeeds.
        ''' </summary>
        Public Shared Function DeSerialize(Of T As New)(ByVal path As String) As T

            Return DeSerialize(Of T)(path, Activator.CreateInstance(Of T)())

        End Function

        Public Class Aid

            ''' <summary>
            ''' A missing attribute leaves its value at 0. CSng parses with the current culture,
            ''' matching the culture-dependent ToString used by the ToNode overloads.
            ''' </summary>
            Public Shared Function NodeToRectangleF(ByVal node As XmlNode) As RectangleF

                Dim att As XmlAttribute
                Dim h, w, x, y As Single
                For Each att In node.Attributes
                    If att.Name = "X" Then x = CSng(att.Value)
                    If att.Name = "Y" Then y = CSng(att.Value)
                    If att.Name = "Width" Then w = CSng(att.Value)
                    If att.Name = "Height" Then h = CSng(att.Value)
                Next
                Return New RectangleF(x, y, w, h)

            End Function

            Public Shared Function NodeToRectangle(ByVal node As XmlNode) As Rectangle

                Dim att As XmlAttribute
                Dim h, w, x, y As Integer
                ' CInt on a string parses it as a number and then rounds to even. For example,
                ' "2.5" becomes 2 and "3.5" becomes 4.
                For Each att In node.Attributes
                    If att.Name = "X" Then x = CInt(att.Value)
                    If att.Name = "Y" Then y = CInt(att.Value)
                    If att.Name = "Width" Then w = CInt(att.Value)
                    If att.Name = "Height" Then h = CInt(att.Value)
                Next
                Return New Rectangle(x, y, w, h)

            End Function

            Public Shared Function NodeToPointF(ByVal node As XmlNode) As PointF

                Dim att As XmlAttribute
                Dim x, y As Single
                For Each att In node.Attributes
                    If att.Name = "X" Then x = CSng(att.Value)
                    If att.Name = "Y" Then y = CSng(att.Value)
                Next
                Return New PointF(x, y)

            End Function

            Public Shared Function NodeToPoint(ByVal node As XmlNode) As Point

                Dim att As XmlAttribute
                ' Values are read as Single and converted with CInt, so a fractional value such as
                ' "10.6" becomes 11 instead of throwing.
                Dim x, y As Single
                For Each att In node.Attributes
                    If att.Name = "X" Then x = CSng(att.Value)
                    If att.Name = "Y" Then y = CSng(att.Value)
                Next
                Return New Point(CInt(x), CInt(y))

            End Function

            Public Shared Function NodeToSizeF(ByVal node As XmlNode) As SizeF

                Dim att As XmlAttribute
                Dim w, h As Single
                For Each att In node.Attributes

                    If att.Name = "Width" Then w = CSng(att.Value)
                    If att.Name = "Height" Then h = CSng(att.Value)

                Next
                Return New SizeF(w, h)

            End Function

            Public Shared Function NodeToSize(ByVal node As XmlNode) As Size

                Dim att As XmlAttribute
                ' Read as Single first, so sizes written by the SizeF overload, such as "12.5",
                ' are accepted and rounded.
                Dim w, h As Single
                For Each att In node.Attributes

                    If att.Name = "Width" Then w = CSng(att.Value)
                    If att.Name = "Height" Then h = CSng(att.Value)

                Next
                Return New Size(CInt(w), CInt(h))

            End Function

            Public Shared Function NodeToFont(ByVal node As XmlNode) As Font

                ' GetAttribute returns Nothing for a missing attribute, so .Value throws here.
                ' This method has no Catch, so the exception reaches the caller.
                Dim Name As String = GetAttribute(node, "Name").Value
                Dim Size As Single = CSng(GetAttribute(node, "Size").Value)
                ' FontStyle is a flags enum. Enum.Parse reads the comma list written by
                ' ToNode(Font), for example "Bold, Italic", back into the combined value.
                Dim Style As FontStyle = [Enum].Parse(GetType(FontStyle), GetAttribute(node, "Style").Value)
                ' The Font constructor without a unit uses points, so a font saved in another unit
                ' is rebuilt with the same number, interpreted as points.
                Return New Font(Name, Size, Style)

            End Function

            Public Shared Function NodeToImage(ByVal node As XmlNode) As Image

                ' Empty text means no image. This matches ToNode(Image), which leaves the element
                ' empty for Nothing.
                If node.InnerText = "" Then Return Nothing
                Dim b As Byte() = Convert.FromBase64String(node.InnerText)
                ' The MemoryStream is left open on purpose: GDI+ needs the source stream to stay
                ' open for as long as the image is in use.
                Dim stream As New MemoryStream(b)
                Return Image.FromStream(stream)

            End Function

            Public Shared Function Base64ToImage(ByVal value As String) As Image

                ' An empty string stands for Nothing, matching what ImageToBase64 returns for
                ' Nothing.
                If value = "" Then Return Nothing
                Dim b As Byte() = Convert.FromBase64String(value)
                Dim stream As New MemoryStream(b)
                Return Image.FromStream(stream)

            End Function

            Public Shared Function ImageToBase64(ByVal img As Image) As String

                Dim ret As String = ""
                If img IsNot Nothing Then
                    Dim backImage As MemoryStream = New MemoryStream()
                    ' Encoded as PNG whatever the image's original format, so the decoded image
                    ' comes back as a PNG.
                    img.Save(backImage, Imaging.ImageFormat.Png)
                    ret = Convert.ToBase64String(backImage.GetBuffer())
                End If
                Return ret

            End Function

            Public Shared Function NodeToString(ByVal node As XmlNode) As String

                Return node.InnerText

            End Function

            ''' <summary>
            ''' Enum.Parse accepts member names and numeric strings. The Object result must be cast
            ''' by the caller to the enum type.
            ''' </summary>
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

                ' CBool reads "True" and "False", as written by ToNode(Boolean). It also reads
                ' numeric text, where "0" gives False and any other number gives True.
                Return CBool(node.InnerText)

            End Function

            Public Shared Function NodeToColor(ByVal node As XmlNode) As Color

                Dim a, r, g, b As Integer
                For Each att As XmlAttribute In node.Attributes
                    ' Each channel is parsed as Single before CInt, so text like "255.0" is
                    ' accepted.
                    If att.Name = "A" Then a = CInt(CSng(att.Value))
                    If att.Name = "R" Then r = CInt(CSng(att.Value))
                    If att.Name = "G" Then g = CInt(CSng(att.Value))
                    If att.Name = "B" Then b = CInt(CSng(att.Value))
                Next

                ' FromArgb throws ArgumentException for any channel outside 0 to 255. A missing A
                ' attribute leaves alpha at 0, which gives a fully transparent color.
                Return Color.FromArgb(a, r, g, b)

            End Function

            Public Shared Function ToNode(ByVal value As Boolean, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ' The element is created by doc but not appended; the caller must insert the
                ' returned node into the tree. The same holds for every ToNode and ToAttribute
                ' overload.
                ret = doc.CreateElement(name)
                ret.AppendChild(doc.CreateTextNode(value.ToString))
                Return ret

            End Function

            Public Shared Function ToNode(ByVal p As RectangleF, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                Dim att As XmlAttribute
                ret = doc.CreateElement(name)

                att = doc.CreateAttribute("X")
                ' Single.ToString uses the current culture, so the decimal separator depends on
                ' the machine's settings, and so does the CSng in NodeToRectangleF that reads it
                ' back.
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

                ' ToAttribute returns XmlNode, and assigning it to an XmlAttribute variable relies
                ' on an implicit narrowing conversion. Font.Size is passed as Double to the Double
                ' overload.
                Dim att_Name As XmlAttribute = ToAttribute(p.Name, "Name", doc)
                Dim att_Size As XmlAttribute = ToAttribute(p.Size, "Size", doc)
                ' Style.ToString writes flag names such as "Bold, Italic", which NodeToFont parses
                ' back.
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
                ' A Nothing image leaves the element without text, and NodeToImage reads that
                ' empty text back as Nothing.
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
                ' An empty string writes no text node. NodeToString then returns "" from
                ' InnerText, so Nothing and "" read back the same.
                If value <> "" Then ret.AppendChild(doc.CreateTextNode(value))
                Return ret

            End Function

            Public Shared Function ToNode(ByVal enumtype As Type, ByVal value As Object, ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                If value IsNot Nothing Then
                    ' Enum.GetName returns a name only for a defined single member. A combined
                    ' flags value, such as two flags or'ed together, has no single name.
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
                ' Only the ARGB channels are stored, as bytes from 0 to 255. A named or system
                ' color reads back through NodeToColor as a plain ARGB color without its name.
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

            ''' <summary>
            ''' The result is an XmlAttribute typed as XmlNode. Callers must append it to an
            ''' element's Attributes, as ToNode(Font) does.
            ''' </summary>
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
                ' Double.ToString uses the current culture, so reading the value back needs the
                ' same decimal separator.
                ret.Value = value.ToString
                Return ret

            End Function

            ''' <summary>
            ''' Returns a detached element with no attributes or text. Read back through
            ''' NodeToString, it gives "".
            ''' </summary>
            Public Shared Function GetEmptyNode(ByVal name As String, ByVal doc As XmlDocument) As XmlNode

                Dim ret As XmlNode
                ret = doc.CreateElement(name)
                Return ret

            End Function

            ''' <summary>
            ''' Returns the first attribute whose name matches, or Nothing when none does.
            ''' NodeToFont calls .Value on the result without a check.
            ''' </summary>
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
