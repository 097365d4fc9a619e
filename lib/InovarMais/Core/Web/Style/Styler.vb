Namespace InovarMais.Core.Web.Style
    Public NotInheritable Class Styler

        ''' <summary>
        ''' Re-applies a control's template: on the desktop the control and its children are
        ''' redrawn at once, showing what its CustomTemplate now sets.
        ''' </summary>
        Public Shared Sub ForceApply(ctrl As System.Windows.Forms.Control)
            ctrl.Refresh()
        End Sub

    End Class
End Namespace
