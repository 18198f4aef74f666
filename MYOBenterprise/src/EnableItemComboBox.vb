''' <summary>
''' The search type list of Search_Data. Its items are rebuilt from the ticked options (fill_searchbox).
''' </summary>
Public Class EnableItemComboBox
    Inherits ComboBox
End Class
