Namespace My

    ''' <summary>
    ''' The Visual Basic application framework starts the toolbar as the main form.
    ''' </summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.valviTro.frmMainSnap
        End Sub

    End Class

End Namespace
