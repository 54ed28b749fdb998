''' <summary>
''' Holds the colours and fonts the interface uses for list rows, footer, info rows, main menu and
''' combo items, plus single form, button and label colours, all selected by a theme name. Each
''' ColorSchema groups a background pair and three foreground pairs with Normal and Selected
''' colours, and the foreground pairs also carry a regular and a bold font. The schemas start from
''' constructor defaults, and Init overwrites them in place. Init stores the name and treats an
''' empty one as "orange", and only "orange" assigns anything; any other name, listed or not, leaves
''' the defaults.
''' </summary>
Public Class VisualTheme

    Public Class ColorSchema
        ''' <summary>
        ''' Foreground colour pair plus fonts; each instance builds its own Tahoma 11 regular and
        ''' 10.5 bold Font objects, which stay until Init replaces them.
        ''' </summary>
        Public Class ColorStatusFont
            Public Selected As Color
            Public Normal As Color
            Public Font As New System.Drawing.Font("Tahoma", 11, FontStyle.Regular)
            Public FontBold As New System.Drawing.Font("Tahoma", 10.5, FontStyle.Bold)

        End Class

        ''' <summary>
        ''' Colour pair without fonts, used for the background of a schema.
        ''' </summary>
        Public Class ColorStatus
            Public Selected As Color
            Public Normal As Color
        End Class


        Public ForeColorTxt As New ColorStatusFont
        Public ForeColorTxtSmall As New ColorStatusFont
        Public ForeColorLabel As New ColorStatusFont
        Public BackColor As New ColorStatus


        ''' <summary>
        ''' Defaults every schema has before Init: black text turning white when selected, on a
        ''' white background that turns PapayaWhip.
        ''' </summary>
        Public Sub New()
            ForeColorTxt.Normal = Color.Black
            ForeColorTxt.Selected = Color.White

            ForeColorTxtSmall.Normal = Color.Black
            ForeColorTxtSmall.Selected = Color.White

            ForeColorLabel.Normal = Color.Black
            ForeColorLabel.Selected = Color.White

            BackColor.Normal = Color.White
            BackColor.Selected = Color.PapayaWhip
        End Sub
    End Class


    ''' <summary>
    ''' Each element gets its own ColorSchema instance, so setting one never changes another.
    ''' </summary>
    Public ListaMainItem As New ColorSchema
    Public ListaSmallItem As New ColorSchema
    Public ListaInfoItem As New ColorSchema
    Public ListaFooter As New ColorSchema

    Public MainMenuItem As New ColorSchema
    Public ComboItem As New ColorSchema

    ''' <summary>
    ''' Nothing yields Color.Empty, which stays in place unless the orange theme is chosen.
    ''' </summary>
    Public LabelColor As Color = Nothing
    Public ButtonColor As Color = Nothing

    Public FormBackColor As Color = Nothing
    Public Tipo As String

    ''' <summary>
    ''' Writes into the existing schema objects without resetting them, so a call with "blu" after
    ''' one with "orange" keeps all the orange values.
    ''' </summary>
    Public Sub Init(ByVal sTipo As String)
        Tipo = sTipo
        If Tipo = "" Then Tipo = "orange"
        Select Case Tipo
            Case "orange"
                FormBackColor = Color.AntiqueWhite
                ButtonColor = Color.OrangeRed
                LabelColor = Color.MidnightBlue

                ' Only this schema and ListaFooter replace FontBold; the other four keep the
                ' constructor's 10.5-pt bold font.
                With ListaMainItem
                    .BackColor.Normal = Color.White
                    .BackColor.Selected = Color.PeachPuff

                    .ForeColorTxt.Normal = Color.Black
                    .ForeColorTxt.Selected = Color.OrangeRed
                    .ForeColorTxt.Font = New System.Drawing.Font("Tahoma", 11, FontStyle.Regular)

                    .ForeColorTxtSmall.Normal = Color.Black
                    .ForeColorTxtSmall.Selected = Color.OrangeRed
                    .ForeColorTxtSmall.Font = New System.Drawing.Font("Tahoma", 10.5, FontStyle.Regular)
                    .ForeColorTxtSmall.FontBold = New System.Drawing.Font("Tahoma", 10.5, FontStyle.Bold)

                    .ForeColorLabel.Normal = Color.OrangeRed
                    .ForeColorLabel.Selected = Color.Sienna
                    .ForeColorLabel.Font = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)
                End With

                ' Smaller than the main rows, with 10.5-pt text, 9-pt secondary text and a
                ' NavajoWhite selection.
                With ListaSmallItem
                    .BackColor.Normal = Color.WhiteSmoke
                    .BackColor.Selected = Color.NavajoWhite

                    .ForeColorTxt.Normal = Color.Black
                    .ForeColorTxt.Selected = Color.OrangeRed
                    .ForeColorTxt.Font = New System.Drawing.Font("Tahoma", 10.5, FontStyle.Regular)

                    .ForeColorTxtSmall.Normal = Color.DimGray
                    .ForeColorTxtSmall.Selected = Color.OrangeRed
                    .ForeColorTxtSmall.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Regular)

                    .ForeColorLabel.Normal = Color.OrangeRed
                    .ForeColorLabel.Selected = Color.Sienna
                    .ForeColorLabel.Font = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)
                End With

                ' Footer text is bold 10.5 pt, and its labels stay Sienna whether selected or not.
                With ListaFooter
                    .BackColor.Normal = Color.WhiteSmoke
                    .BackColor.Selected = Color.Gainsboro


                    .ForeColorTxt.Normal = Color.Black
                    .ForeColorTxt.Selected = Color.OrangeRed
                    .ForeColorTxt.Font = New System.Drawing.Font("Tahoma", 10.5, FontStyle.Bold)

                    ' Three-argument FromArgb gives an opaque dark grey just short of black.
                    .ForeColorTxtSmall.Normal = Color.FromArgb(32, 32, 32)
                    .ForeColorTxtSmall.Selected = Color.Sienna
                    .ForeColorTxtSmall.Font = New System.Drawing.Font("Tahoma", 10.5, FontStyle.Regular)
                    .ForeColorTxtSmall.FontBold = New System.Drawing.Font("Tahoma", 10.5, FontStyle.Bold)

                    .ForeColorLabel.Normal = Color.Sienna
                    .ForeColorLabel.Selected = Color.Sienna
                    .ForeColorLabel.Font = New System.Drawing.Font("Tahoma", 10.5, FontStyle.Regular)
                End With

                ' Normal and selected backgrounds both match FormBackColor, so selecting an info
                ' row leaves its background unchanged.
                With ListaInfoItem
                    .BackColor.Normal = Color.AntiqueWhite
                    .BackColor.Selected = Color.AntiqueWhite

                    .ForeColorTxt.Normal = Color.Black
                    .ForeColorTxt.Selected = Color.OrangeRed
                    .ForeColorTxt.Font = New System.Drawing.Font("Tahoma", 11, FontStyle.Regular)

                    .ForeColorTxtSmall.Normal = Color.Black
                    .ForeColorTxtSmall.Selected = Color.OrangeRed
                    .ForeColorTxtSmall.Font = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)

                    .ForeColorLabel.Normal = Color.OrangeRed
                    .ForeColorLabel.Selected = Color.Black
                    .ForeColorLabel.Font = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)
                End With

                ' Menu entries use the largest text of any schema, at 13 pt.
                With MainMenuItem
                    .BackColor.Normal = Color.White
                    .BackColor.Selected = Color.Wheat

                    .ForeColorTxt.Normal = Color.Black
                    .ForeColorTxt.Selected = Color.OrangeRed
                    .ForeColorTxt.Font = New System.Drawing.Font("Tahoma", 13, FontStyle.Regular)

                    .ForeColorTxtSmall.Normal = Color.DimGray
                    .ForeColorTxtSmall.Selected = Color.OrangeRed
                    .ForeColorTxtSmall.Font = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)

                    .ForeColorLabel.Normal = Color.SaddleBrown
                    .ForeColorLabel.Selected = Color.Black
                    .ForeColorLabel.Font = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)
                End With

                ' Combo items differ from menu items only in 11-pt text and SaddleBrown secondary
                ' text.
                With ComboItem
                    .BackColor.Normal = Color.White
                    .BackColor.Selected = Color.Wheat

                    .ForeColorTxt.Normal = Color.Black
                    .ForeColorTxt.Selected = Color.OrangeRed
                    .ForeColorTxt.Font = New System.Drawing.Font("Tahoma", 11, FontStyle.Regular)

                    .ForeColorTxtSmall.Normal = Color.SaddleBrown
                    .ForeColorTxtSmall.Selected = Color.OrangeRed
                    .ForeColorTxtSmall.Font = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)

                    .ForeColorLabel.Normal = Color.SaddleBrown
                    .ForeColorLabel.Selected = Color.Black
                    .ForeColorLabel.Font = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)
                End With
            ' These names are accepted but set nothing, leaving constructor defaults and
            ' Color.Empty for the form, button and label colours.
            Case "blu"


            Case "green"

            Case "dark"


        End Select

    End Sub
End Class
