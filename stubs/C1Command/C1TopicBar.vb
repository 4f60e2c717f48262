' Stand-in for ComponentOne's C1TopicBar: the scrolling panel the host's TopicBar lays its pages out in.
Imports System.Windows.Forms

Namespace C1.Win.C1Command

    Public Class C1TopicBar
        Inherits FlowLayoutPanel

        Public Sub New()
            FlowDirection = FlowDirection.TopDown
            WrapContents = False
            AutoScroll = True
        End Sub
    End Class

End Namespace
