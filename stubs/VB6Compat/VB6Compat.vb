' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which is not
' to be had here: the control arrays (a control's index in its array, the array's events raised
' by every member) and the twips/pixels conversions, only the members that Window calls.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public MustInherit Class BaseControlArray(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly items As New SortedList(Of Short, T)

        Protected Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>The member at index; Nothing when none was given that index.</summary>
        Default Public ReadOnly Property Item(ByVal index As Short) As T
            Get
                Dim c As T = Nothing
                items.TryGetValue(index, c)
                Return c
            End Get
        End Property

        Public Sub SetIndex(ByVal o As T, ByVal index As Short)
            items(index) = o
            HookUp(o)
        End Sub

        Public Function GetIndex(ByVal o As T) As Short
            Return items.Keys(items.IndexOfValue(o))
        End Function

        Protected MustOverride Sub HookUp(ByVal o As T)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class PictureBoxArray
        Inherits BaseControlArray(Of PictureBox)
        Public Event Click As EventHandler
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
        Protected Overrides Sub HookUp(ByVal o As PictureBox)
            AddHandler o.Click, Sub(s, e) RaiseEvent Click(s, e)
        End Sub
    End Class

    Public Class TextBoxArray
        Inherits BaseControlArray(Of TextBox)
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
        Protected Overrides Sub HookUp(ByVal o As TextBox)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits BaseControlArray(Of RadioButton)
        Public Event CheckedChanged As EventHandler
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
        Protected Overrides Sub HookUp(ByVal o As RadioButton)
            AddHandler o.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(s, e)
        End Sub
    End Class

    ''' <summary>VB6 measures in twips: 1440 to the inch, at the screen's pixels per inch.</summary>
    Public Module Support
        Private ReadOnly dpiY As Single = Drawing.Graphics.FromHwnd(IntPtr.Zero).DpiY

        Public Function PixelsToTwipsY(ByVal y As Double) As Double
            Return y * 1440 / dpiY
        End Function

        Public Function TwipsToPixelsY(ByVal y As Double) As Double
            Return y * dpiY / 1440
        End Function
    End Module

End Namespace
