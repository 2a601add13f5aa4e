' Stand-in for C1.Win.C1Sizer.C1SizerLight, the component that resizes a form's controls with the
' form: a plain component that keeps its settings and resizes nothing.
Imports System.ComponentModel

Namespace C1.Win.C1Sizer
    Public Class C1SizerLight
        Inherits Component
        Implements ISupportInitialize

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Enabled As Boolean = True
        Public Property ResizeFonts As Boolean

        Public Sub SetAutoResize(ByVal ctl As Control, ByVal value As Boolean)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
