' Stand-in for ComponentOne C1Input: a date editor on a DateTimePicker.
Namespace C1.Win.C1Input

    Public Enum FormatTypeEnum
        ShortDate
    End Enum

    Public Class C1DateEdit
        Inherits DateTimePicker
        Implements System.ComponentModel.ISupportInitialize

        Public Property FormatType As FormatTypeEnum

        Public Sub New()
            Format = DateTimePickerFormat.Custom
            CustomFormat = "yyyy-MM-dd"
        End Sub

        ''' <summary>The chosen date; a date written as text is taken as that date.</summary>
        Public Shadows Property Value As Object
            Get
                Return MyBase.Value.Date
            End Get
            Set(ByVal v As Object)
                MyBase.Value = CDate(v)
            End Set
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace C1.Win.C1FlexGrid
    ' ModProc.vb imports this namespace; nothing in it is used.
    Friend Class NamespaceHolder
    End Class
End Namespace
