''' <summary>
''' Values shared by the parts of Form1: the settings paths, the start-up flags, the trial sheet
''' count and what get_angle_new finds in the bottom marker row.
''' </summary>
Module CommonModule
    Public doc_folder As String
    Public markunifofile_name As String
    Public prg_data_folder As String
    Public inst_drv As String
    Public all_count As Integer
    Public st_flg As Boolean
    Public panel_close As Boolean
    Public pctsource_visible As Boolean
    Public naming_pass As Boolean
    Public markuninfopathcreate As Boolean
    Public seikai_saikadan_mark_or_not() As Boolean
    Public seikai_saikadan_no_ue_hidarihasi As Boolean
End Module
