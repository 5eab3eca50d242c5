Imports System.Windows.Forms.Design

Namespace CustomControls
''' <summary>
''' In the designer an SJScrollbar can be moved and stretched along its length only. Its other
''' side is fixed to the arrow image by SetupForOrientation.
''' </summary>
Public Class ScrollbarControlDesigner
    Inherits ControlDesigner

    Public Overrides ReadOnly Property SelectionRules As SelectionRules
        Get
            Dim Rules As SelectionRules = SelectionRules.Visible Or SelectionRules.Moveable
            Dim Bar As SJScrollbar = Me.Control

            If Bar.Orientation = Orientation.Vertical Then
                Return Rules Or SelectionRules.TopSizeable Or SelectionRules.BottomSizeable
            Else
                Return Rules Or SelectionRules.LeftSizeable Or SelectionRules.RightSizeable
            End If
        End Get
    End Property
End Class
End Namespace
