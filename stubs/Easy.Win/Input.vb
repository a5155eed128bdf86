' Stand-in for Easy.Win: labelled input controls (text box, date picker) and their designer properties.
Namespace Easy.Win.Input

    ''' <summary>A label and an editor; the designer-only properties are kept as plain properties.</summary>
    Public MustInherit Class EasyInputBase
        Inherits UserControl

        Protected ReadOnly mLabel As New Label
        Protected Editor As Control

        Protected Sub SetEditor(ByVal c As Control)
            Editor = c
            mLabel.AutoSize = False
            mLabel.Width = 80
            mLabel.Dock = DockStyle.Left
            mLabel.TextAlign = ContentAlignment.MiddleLeft
            c.Dock = DockStyle.Fill
            Controls.Add(c)
            Controls.Add(mLabel)
        End Sub

        Public Property LabelText As String
            Get
                Return mLabel.Text
            End Get
            Set(ByVal value As String)
                mLabel.Text = value
            End Set
        End Property

        Public Property ShowLabel As Boolean
            Get
                Return mLabel.Visible
            End Get
            Set(ByVal value As Boolean)
                mLabel.Visible = value
            End Set
        End Property

        Public Shadows Sub Focus()
            Editor.Focus()
        End Sub

        Public Property ContextMenuTextBox As Object
        Public Property DB_AbleUsers As String
        Public Property DB_Anchor As AnchorStyles
        Public Property DB_DBKey As Boolean
        Public Property DB_DefaultValue As Object
        Public Property DB_Descript As String
        Public Property DB_Editable As Boolean
        Public Property DB_EditableExpress As String
        Public Property DB_Expression As String
        Public Property DB_FieldName As String
        Public Property DB_Filter As Boolean
        Public Property DB_FilterIndex As Integer
        Public Property DB_MustInput As Boolean
        Public Property DB_Print As Boolean
        Public Property DB_Protect As Boolean
        Public Property DB_RelationField As String
        Public Property DB_SelActiveByField As String
        Public Property DB_SourceString As String
        Public Property DB_SrcField As String
        Public Property DB_SrcTable As String
        Public Property DB_Update As Boolean
        Public Property DB_ValidationMessage As String
        Public Property DB_ValidationString As String
        Public Property DB_Visible As Short
        Public Property DB_VisibleExpress As String
        Public Property OriginalValue As Object
    End Class

    Public Class EasyTextBox
        Inherits EasyInputBase

        Public Enum FieldTypeEnum
            TextField
            NumberField
        End Enum

        Private ReadOnly mText As New TextBox

        Public Sub New()
            SetEditor(mText)
        End Sub

        Public Property DataType As FieldTypeEnum
        Public Property EditMask As String
        Public Property Format As String
        Public Property PromptChar As String

        Public Property Value As Object
            Get
                Return mText.Text
            End Get
            Set(ByVal v As Object)
                mText.Text = CStr(v & "")
            End Set
        End Property
    End Class

    Public Class EasyDatePicker
        Inherits EasyInputBase

        Private ReadOnly mPicker As New DateTimePicker

        Public Sub New()
            mPicker.Format = DateTimePickerFormat.Custom
            mPicker.CustomFormat = "yyyy-MM-dd"
            mPicker.ShowCheckBox = True
            mPicker.Checked = False
            SetEditor(mPicker)
        End Sub

        ''' <summary>The chosen date; Nothing while no date is chosen.</summary>
        Public Property Value As Object
            Get
                If Not mPicker.Checked Then Return Nothing
                Return mPicker.Value.Date
            End Get
            Set(ByVal v As Object)
                If v Is Nothing Then
                    mPicker.Checked = False
                Else
                    mPicker.Value = CDate(v)
                    mPicker.Checked = True
                End If
            End Set
        End Property
    End Class

End Namespace
