' Stand-in for the maker's InovarAlunos library: its embedded icons (InovarAlunos.EmbeddedResources).
' The icon files are not to be had; each icon is drawn in code as a small picture of what it means.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace InovarAlunos.EmbeddedResources

    Public Enum MyResourcesIcons
        Remove
        eye_off
        eye_on
        help
    End Enum

    Public NotInheritable Class MyResources
        Private Sub New()
        End Sub

        Private Shared ReadOnly Desenhados As New Dictionary(Of MyResourcesIcons, Image)

        ''' <summary>The icon as a 16x16 image (the same image for the same icon).</summary>
        Public Shared Function GetIcon(icon As MyResourcesIcons) As Image
            SyncLock Desenhados
                Dim img As Image = Nothing
                If Not Desenhados.TryGetValue(icon, img) Then
                    img = Desenha(icon)
                    Desenhados(icon) = img
                End If
                Return img
            End SyncLock
        End Function

        Private Shared Function Desenha(icon As MyResourcesIcons) As Image
            Dim bmp As New Bitmap(16, 16)
            Using g = Graphics.FromImage(bmp)
                g.SmoothingMode = SmoothingMode.AntiAlias
                Select Case icon
                    Case MyResourcesIcons.Remove
                        Using p As New Pen(Color.Firebrick, 2)
                            g.DrawLine(p, 3, 3, 12, 12)
                            g.DrawLine(p, 12, 3, 3, 12)
                        End Using
                    Case MyResourcesIcons.eye_on, MyResourcesIcons.eye_off
                        Using p As New Pen(Color.DimGray, 1.5F)
                            g.DrawEllipse(p, 1, 4, 13, 7)
                            g.FillEllipse(Brushes.DimGray, 6, 5, 4, 4)
                            If icon = MyResourcesIcons.eye_off Then g.DrawLine(p, 2, 14, 14, 1)
                        End Using
                    Case MyResourcesIcons.help
                        ' a question mark, drawn with lines (no font needed)
                        g.FillEllipse(Brushes.SteelBlue, 0, 0, 15, 15)
                        Using p As New Pen(Color.White, 2)
                            g.DrawArc(p, 5, 3, 6, 5, 180, 270)
                            g.DrawLine(p, 8, 8, 8, 10)
                        End Using
                        g.FillRectangle(Brushes.White, 7, 11, 2, 2)
                End Select
            End Using
            Return bmp
        End Function
    End Class

End Namespace
