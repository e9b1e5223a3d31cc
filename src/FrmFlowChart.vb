''' <summary>
''' Maintenance > View the Tier Level Chart. The chart picture is not to hand, so the picture box
''' shows a blank page of the chart's size.
''' </summary>
Public Class FrmFlowChart

    Private Sub FrmFlowChart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If PicChart.Image Is Nothing Then
            PicChart.Image = New System.Drawing.Bitmap(PicChart.Width, PicChart.Height)
            Using G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(PicChart.Image)
                G.Clear(System.Drawing.Color.White)
            End Using
        End If
    End Sub

    Private Sub CmdClose_Click(sender As Object, e As EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub
End Class
