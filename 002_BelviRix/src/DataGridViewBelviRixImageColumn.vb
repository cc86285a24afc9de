Partial Public Class frmDssMessageBox

    ''' <summary>
    ''' 表示制限の旗を表示する列
    ''' </summary>
    Private Class DataGridViewBelviRixImageColumn
        Inherits DataGridViewImageColumn

        Public Sub New()
            ' Every cell of the column is created from this template, so each one shows either the
            ' flag or the empty image chosen below.
            CellTemplate = New DataGridViewBelviRixImageCell
            Width = 20
        End Sub
    End Class

    ''' <summary>
    ''' 表示制限ならば旗を、それ以外は何も表示しないセル
    ''' </summary>
    Private Class DataGridViewBelviRixImageCell
        Inherits DataGridViewImageCell

        ''' <summary>表示制限の旗（空の画像）</summary>
        Private Shared ReadOnly RestrictionFlag As Image = New Bitmap(16, 16)
        ''' <summary>何も表示しない画像</summary>
        Private Shared ReadOnly EmptyImage As Image = New Bitmap(1, 1)

        ''' <summary>
        ''' New rows start with the one-pixel empty image instead of the base image cell's default
        ''' new-row image.
        ''' </summary>
        Public Overrides ReadOnly Property DefaultNewRowValue As Object
            Get
                Return EmptyImage
            End Get
        End Property

        Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle,
                                                       valueTypeConverter As System.ComponentModel.TypeConverter,
                                                       formattedValueTypeConverter As System.ComponentModel.TypeConverter,
                                                       context As DataGridViewDataErrorContexts) As Object
            ' Only an ImageCellValue equal to ViewRestriction shows the flag; Nothing, any other
            ' enum value and values of any other type all get the empty image. Both bitmaps are
            ' shared by every cell.
            If TypeOf value Is ImageCellValue AndAlso CType(value, ImageCellValue) = ImageCellValue.ViewRestriction Then
                Return RestrictionFlag
            End If
            Return EmptyImage
        End Function
    End Class

End Class
