#Region "Usings"

Imports System.ComponentModel
Imports System.Windows.Forms

#End Region

''' <summary>
''' The designer selects Value first in the property grid.
''' </summary>
<DefaultProperty("Value")> _
Public Class ctlXProgressBar

    Public Sub New()
        ' Benutzersteuerelement initialisieren...
        Size = New Size(120, 23)

        InitializeComponent()
    End Sub


#Region "Eigenschaften"

    ' Standardwerte
    Private _Minimum As Integer = 0
    ''' <summary>
    ''' All three setters keep Minimum &lt;= Value &lt;= Maximum. Value's clamping and the drawing
    ''' code both rely on this.
    ''' </summary>
    Private _Maximum As Integer = 100
    Private _Value As Integer = 0
    Private _Prefix As String = ""
    Private _Suffix As String = ""
    Private _Caption As String = ""
    Private _ShowPercentage As Boolean = True
    Private _ShowValue As Boolean = False
    ''' <summary>
    ''' Must match the DefaultValue string on ProgressBarColor, or the designer would treat the
    ''' default green as a changed value and serialize it.
    ''' </summary>
    Private _ProgressBarColor As Color = Color.FromArgb(0, 192, 0)

    ''' <summary>
    ''' Die untere Begrenzung des ProgressBar-Breichs
    ''' </summary>
    <DefaultValue(0)> _
    <Description("Die untere Begrenzung des ProgressBar-Breichs")> _
    Public Property Minimum() As Integer
        Get
            Return _Minimum
        End Get
        Set(ByVal value As Integer)
            ' A negative minimum is raised to 0; setting -5 stores 0.
            If value < 0 Then
                value = 0
            End If

            ' Raising Minimum past Maximum pulls Maximum up with it. With Maximum 100, setting
            ' Minimum to 150 makes both 150.
            If value > _Maximum Then
                _Maximum = value
            End If
            _Minimum = value


            ' Pulls Value up so it stays inside the new range.
            If _Value < _Minimum Then
                _Value = _Minimum
            End If

            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Die obere Begrenzung des ProgressBar-Bereichs
    ''' </summary>
    <DefaultValue(100)> _
    <Description("Die obere Begrenzung des ProgressBar-Bereichs")> _
    Public Property Maximum() As Integer
        Get
            Return _Maximum
        End Get
        Set(ByVal value As Integer)
            ' Lowering Maximum below Minimum pulls Minimum down. With Minimum 80, setting Maximum
            ' to 50 makes both 50, and Value is then clamped to 50.
            If value < _Minimum Then
                _Minimum = value
            End If

            _Maximum = value

            If _Value > _Maximum Then
                _Value = _Maximum
            End If


            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Ruft die aktuelle Größe des Bereichssteuerelements ab oder legt diesen Wert fest.
    ''' </summary>
    <DefaultValue(0)> _
    <Description("Ruft die aktuelle Größe des Bereichssteuerelements ab oder legt diesen Wert fest.")> _
    Public Property Value() As Integer
        Get
            Return _Value
        End Get
        Set(ByVal newValue As Integer)
            ' The old value and old text are captured before the change, because both the old bar
            ' edge and the old text area must be repainted.
            Dim currValue As Integer = _Value
            Dim oldText As String = GetText()
            If newValue < _Minimum Then
                _Value = _Minimum
            ElseIf newValue > _Maximum Then
                _Value = _Maximum
            Else
                _Value = newValue
            End If

            Dim percent As Single
            Dim newValueRectangle As Rectangle = ClientRectangle
            Dim oldValueRectangle As Rectangle = ClientRectangle

            ' Math.Max(..., 1) avoids dividing by zero when Minimum equals Maximum. For a range of
            ' 0 to 100, Value 25 and a width of 120, percent is 0.25 and the bar is 30 pixels
            ' wide.
            percent = CSng((_Value - _Minimum)) / CSng(Math.Max(_Maximum - _Minimum, 1))
            newValueRectangle.Width = CInt(newValueRectangle.Width * percent)
            percent = CSng((currValue - _Minimum)) / CSng(Math.Max(_Maximum - _Minimum, 1))
            oldValueRectangle.Width = CInt(oldValueRectangle.Width * percent)
            Dim updateRectangle As New Rectangle()
            ' Only the strip between the old and new bar edges is repainted. Growing from 30 to 60
            ' pixels invalidates X 30 with width 30; shrinking uses the same strip from the other
            ' side.
            If newValueRectangle.Width > oldValueRectangle.Width Then
                updateRectangle.X = oldValueRectangle.Size.Width
                updateRectangle.Width = newValueRectangle.Width - oldValueRectangle.Width
            Else
                updateRectangle.X = newValueRectangle.Size.Width
                updateRectangle.Width = oldValueRectangle.Width - newValueRectangle.Width
            End If
            ' The strip spans the full control height, so the whole column between the two edges
            ' is redrawn.
            updateRectangle.Height = Height
            Invalidate(updateRectangle)

            ' The old text's centered box is rebuilt exactly as DrawString places it, so the
            ' previous label is erased wherever the bar strip does not cover it.
            Dim oldTextSize As SizeF = MeasureString(oldText)
            Dim oldTextRect As New Rectangle(New Point(CInt((Width - oldTextSize.Width) / 2.0F), CInt((Height - oldTextSize.Height) / 2.0F)), New Size(CInt(oldTextSize.Width), CInt(oldTextSize.Height)))
            Invalidate(oldTextRect)
        End Set
    End Property

    ''' <summary>
    ''' Präfix des angezeigten Wertes
    ''' </summary>
    <DefaultValue("")> _
    <Description("Präfix des angezeigten Wertes")> _
    Public Property Prefix() As String
        Get
            Return _Prefix
        End Get
        Set(ByVal value As String)
            _Prefix = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Suffix des angezeigten Wertes
    ''' </summary>
    <DefaultValue("")> _
    <Description("Suffix des angezeigten Wertes")> _
    Public Property Suffix() As String
        Get
            Return _Suffix
        End Get
        Set(ByVal value As String)
            _Suffix = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Ein Text der anstatt eines Wertes angezeigt wird.
    ''' </summary>
    <DefaultValue("")> _
    <Description("Ein Text der anstatt eines Wertes angezeigt wird.")> _
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Zeigt den prozentualen Fortschritt des Balkens
    ''' </summary>
    <DefaultValue(True)> _
    <Description("Zeigt den prozentualen Fortschritt des Balkens")> _
    Public Property ShowPercentage() As Boolean
        Get
            Return _ShowPercentage
        End Get
        Set(ByVal value As Boolean)
            _ShowPercentage = value
            ' ShowPercentage and ShowValue exclude each other only when one is set to True;
            ' setting either to False leaves the other unchanged.
            If value Then
                _ShowValue = False
            End If
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Zeigt den aktuellen Wert des Balkens
    ''' </summary>
    <DefaultValue(False)> _
    <Description("Zeigt den aktuellen Wert des Balkens")> _
    Public Property ShowValue() As Boolean
        Get
            Return _ShowValue
        End Get
        Set(ByVal value As Boolean)
            _ShowValue = value
            If value Then
                _ShowPercentage = False
            End If
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Ruft die Farbe ab, in der der Fortschrittsbalken dargestellt wird, oder legt diese fest.
    ''' </summary>
    <DefaultValue(GetType(Color), "0, 192, 0")> _
    <Description("Ruft die Farbe ab, in der der Fortschrittsbalken dargestellt wird, oder legt diese fest.")> _
    Public Property ProgressBarColor() As Color
        Get
            Return _ProgressBarColor
        End Get
        Set(ByVal value As Color)
            _ProgressBarColor = value
            Invalidate()
        End Set
    End Property

#End Region

#Region "ÜberladeneMethoden"

    ''' <summary>
    ''' The bar width and the text centering both depend on the size, so the whole control is
    ''' repainted.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        With e
            Dim g As Graphics = .Graphics

            Dim progressBrush As New SolidBrush(_ProgressBarColor)
            ' Uses the same fraction as the Value setter, so the painted edge matches the strip
            ' that setter invalidated.
            Dim percent As Single = CSng((_Value - _Minimum)) / CSng(Math.Max(_Maximum - _Minimum, 1))
            Dim progressRectangle As Rectangle = ClientRectangle
            progressRectangle.Width = CInt(progressRectangle.Width * percent)
            g.FillRectangle(progressBrush, progressRectangle)

            ' The border is drawn after the fill so it lies on top of the bar. Any other border
            ' style draws no border.
            If Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D Then
                Draw3DBorder(g)
            ElseIf Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle Then
                DrawSingleBorder(g)
            End If

            ' The text is drawn last so it stays readable over both the bar and the border.
            DrawString(g)

            progressBrush.Dispose()
            ' The base call comes after the control's own drawing, so handlers of the Paint event
            ' draw on top of it.
            MyBase.OnPaint(e)
        End With 'e
    End Sub

#End Region

#Region "Methoden"

    ''' <summary>
    ''' Den richtigen Text holen, dh. Prozentbalken etc. abfragen
    ''' </summary>
    ''' <returns></returns>
    Public Function GetText() As String
        ' Priority order: percentage, then value, then caption. Caption shows only when both flags
        ' are off; with the defaults, the text is "0%".
        If _ShowPercentage And Not _ShowValue Then
            ' CInt rounds half to even, so 12.5 percent shows as "12%" and 13.5 percent as "14%".
            Return _Prefix + CInt(Me.GetPercentage()).ToString() + "%" + _Suffix
        ElseIf _ShowValue Then
            Return _Prefix + _Value.ToString() + _Suffix
        ElseIf (_Caption <> "") Then
            Return _Caption
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Berechnet den Prozentsatz, der im Menü angezeigt wird
    ''' </summary>
    ''' <returns></returns>
    Public Function GetPercentage() As Single
        ' In Visual Basic, / divides as floating point even for integers. Value 1 in a range of 0
        ' to 3 gives 33.33.
        Return CSng((_Value - _Minimum) / Math.Max(_Maximum - _Minimum, 1) * 100)
    End Function

    ''' <summary>
    ''' Zeigt einen 3D-Rahmen
    ''' </summary>
    ''' <param name="g"></param>
    Private Sub Draw3DBorder(ByVal g As Graphics)
        ' Pens.White has width 1, so the right and bottom lines fall at Width-1 and Height-1, the
        ' last pixels inside the client area.
        Dim penWidth As Integer = CInt(Pens.White.Width)
        ' Dark top and left edges with white bottom and right edges give a sunken look.
        g.DrawLine(Pens.DarkGray, New Point(ClientRectangle.Left, ClientRectangle.Top), New Point(ClientRectangle.Width - penWidth, ClientRectangle.Top))
        g.DrawLine(Pens.DarkGray, New Point(ClientRectangle.Left, ClientRectangle.Top), New Point(ClientRectangle.Left, ClientRectangle.Height - penWidth))
        g.DrawLine(Pens.White, New Point(ClientRectangle.Left, ClientRectangle.Height - penWidth), New Point(ClientRectangle.Width - penWidth, ClientRectangle.Height - penWidth))
        g.DrawLine(Pens.White, New Point(ClientRectangle.Width - penWidth, ClientRectangle.Top), New Point(ClientRectangle.Width - penWidth, ClientRectangle.Height - penWidth))
    End Sub

    ''' <summary>
    ''' Zeigt eine Einfachen Rahmen
    ''' </summary>
    ''' <param name="g"></param>
    Private Sub DrawSingleBorder(ByVal g As Graphics)
        ' The width is taken from a 0.25 pen; CInt rounds that to 0, so lineWidth is 0 in the
        ' lines below.
        Dim borderPen As New Pen(Brushes.Black, 0.25F)
        Dim lineWidth As Integer = CInt(borderPen.Width)
        borderPen.Dispose()
        g.DrawLine(Pens.Black, New Point(ClientRectangle.Left, ClientRectangle.Top), New Point(ClientRectangle.Width - lineWidth, ClientRectangle.Top))
        g.DrawLine(Pens.Black, New Point(ClientRectangle.Left, ClientRectangle.Top), New Point(ClientRectangle.Left, ClientRectangle.Height - lineWidth))
        g.DrawLine(Pens.Black, New Point(ClientRectangle.Left, ClientRectangle.Height - lineWidth), New Point(ClientRectangle.Width - lineWidth, ClientRectangle.Height - lineWidth))
        g.DrawLine(Pens.Black, New Point(ClientRectangle.Width - lineWidth, ClientRectangle.Top), New Point(ClientRectangle.Width - lineWidth, ClientRectangle.Height - lineWidth))
    End Sub

    ''' <summary>
    ''' Zeigt einen Text
    ''' </summary>
    ''' <param name="g"></param>
    Private Sub DrawString(ByVal g As Graphics)
        ' The text is centered. A 30-pixel-wide label in a 120-pixel control starts at X 45.
        Dim textSize As SizeF = MeasureString(GetText())
        Using textBrush As New SolidBrush(ForeColor)
            g.DrawString(GetText(), Font, textBrush, (Width - textSize.Width) / 2.0F, (Height - textSize.Height) / 2.0F)
        End Using
    End Sub

    Private Function MeasureString(ByVal measureText As String) As SizeF
        ' A 1x1 bitmap supplies a Graphics outside painting, so the Value setter can measure text.
        ' Using disposes both.
        Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
            Return g.MeasureString(measureText, Font)
        End Using
    End Function

#End Region

End Class
