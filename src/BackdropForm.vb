' On load, raises the form, applies the configured opacity and lays a bitmap built from the
' ghost-image setting over its background.
Option Strict On
Option Explicit On
Imports System.Windows.Forms

Public Class BackdropForm
    Private Sub GhostForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        BringToFront()
        Opacity = BackdropSettings.Ghost_TaskBarOpacity

        ' Either condition picks tiling; every other setting stretches the image across the form.
        If BackdropSettings.Ghost_SteadOfImage = True OrElse BackdropSettings.Ghost_ImageFile = "uPICTURE" Then
            BackgroundImageLayout = ImageLayout.Tile
            Application.DoEvents()
        Else
            BackgroundImageLayout = ImageLayout.Stretch
            Application.DoEvents()
        End If

        BackgroundImage = New Bitmap(BackdropSettings.Ghost_GhostImage)


    End Sub
End Class
