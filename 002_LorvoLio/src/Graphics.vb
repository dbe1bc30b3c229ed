''' <summary>
''' The fixed colours, brushes, pens and font that every screen draws with.
''' </summary>
Friend Module Graphics
  Friend BackgroundColor As Color = Color.WhiteSmoke
  Friend ActiveBrush As Brush = New SolidBrush(Color.LightSteelBlue)
  Friend NotActiveBrush As Brush = New SolidBrush(Color.Lavender)
  Friend CaptionFont As New Font("Tahoma", 9, FontStyle.Bold)
  Friend CaptionBrush As Brush = New SolidBrush(Color.Black)
  Friend HighLightPen As New Pen(Color.White)
  Friend ShadowPen As New Pen(Color.SlateGray)
End Module
