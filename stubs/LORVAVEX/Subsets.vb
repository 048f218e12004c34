' Stand-in for the LORVAVEX framework's subsets (document lists fed by a report, table dbSubsets),
' their buttons (dbButtons) with uploaded icon images (dbImages), and the saved grid layouts
' (dbControlLayouts).
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    Public Class CLS_SubsetInfo
        Public Enum eSubSetSourceType
            Report = 1
            ReportFilter = 2
            REPORTE = 3
        End Enum

        Public Property Id As Integer
        Public Property Code As String
        Public Property Title As String
        Public Property AllowEdit As Boolean
        Public Property AllowNew As Boolean
        Public Property AllowDelete As Boolean
        Public Property DisplayEmailButton As Boolean
        Public Property DisplayExcelButton As Boolean
        Public Property DisplayPreviewButton As Boolean
        Public Property SourceId As Integer
        Public Property SourceType As eSubSetSourceType
    End Class

    Public Class CLS_OptionTypeInfo
        Public Enum eMinetraElement
            NINGUNO = 0
            DESKTOP = 1
        End Enum
    End Class

    Public Class CLS_ButtonInfo
        Public Enum eType
            SystemBussinesProcess = 1
            Process = 2
            PROCEDIMIENTO = 3
        End Enum

        Public Property Id As Integer
        Public Property ProgramName As String
        Public Property ProgramSectionName As String
        Public Property IdConfiguracion As Integer
        Public Property Prompt As String
        Public Property Description As String
        Public Property ProcessType As eType
        Public Property MinetraOptionType As CLS_OptionTypeInfo.eMinetraElement
        Public Property Enabled As Boolean
        Public Property ExeFullPath As String
        Public Property ExeParameters As String
        Public Property IconPath As String
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

    Public Class CLS_eControlLayout_Info
        Public Property Id As Integer
        Public Property IsDefault As Boolean
        Public Property FormName As String
        Public Property LayoutName As String
        Public Property LayoutXml As String
        Public Property ExtraKey As Integer
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_SubSet
        ''' <summary>The subset with that code, or Nothing when there is none.</summary>
        Public Function GetSubSetConfiguration(Code As String) As CLS_SubsetInfo
            Dim dt = SqlHelper.ExecuteDatatable("SELECT * FROM dbSubsets WHERE Code = @code", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, SqlArg("@code", Code))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New CLS_SubsetInfo With {.Id = r("Id"), .Code = r("Code").ToString(), .Title = r("Title").ToString(), .AllowEdit = r("AllowEdit"),
                .AllowNew = r("AllowNew"), .AllowDelete = r("AllowDelete"), .DisplayEmailButton = r("DisplayEmailButton"), .DisplayExcelButton = r("DisplayExcelButton"),
                .DisplayPreviewButton = r("DisplayPreviewButton"), .SourceId = r("SourceId"), .SourceType = r("SourceType")}
        End Function

        ''' <summary>Inserts or updates the subset; returns its id.</summary>
        Public Function Save(Info As CLS_SubsetInfo) As Integer
            Dim values = {SqlArg("@id", Info.Id), SqlArg("@code", Info.Code), SqlArg("@title", If(Info.Title, "")), SqlArg("@edit", Info.AllowEdit), SqlArg("@new", Info.AllowNew),
                SqlArg("@delete", Info.AllowDelete), SqlArg("@email", Info.DisplayEmailButton), SqlArg("@excel", Info.DisplayExcelButton), SqlArg("@preview", Info.DisplayPreviewButton),
                SqlArg("@source", Info.SourceId), SqlArg("@type", CInt(Info.SourceType))}
            Dim cs = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            If Info.Id > 0 Then
                SqlHelper.ExecuteNonQuery("UPDATE dbSubsets SET Code = @code, Title = @title, AllowEdit = @edit, AllowNew = @new, AllowDelete = @delete, DisplayEmailButton = @email, " &
                    "DisplayExcelButton = @excel, DisplayPreviewButton = @preview, SourceId = @source, SourceType = @type WHERE Id = @id", cs, values)
            Else
                Info.Id = Convert.ToInt32(SqlHelper.ExecuteScalar("INSERT INTO dbSubsets (Code, Title, AllowEdit, AllowNew, AllowDelete, DisplayEmailButton, DisplayExcelButton, DisplayPreviewButton, SourceId, SourceType) " &
                    "VALUES (@code, @title, @edit, @new, @delete, @email, @excel, @preview, @source, @type); SELECT LAST_INSERT_ID();", cs, values))
            End If
            Return Info.Id
        End Function
    End Class

    Public Class CLS_Button
        Private ReadOnly Property ConnectionString As String
            Get
                Return LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        ''' <summary>The buttons matching the filter's program, section, subset id and prompt (the ones it sets).</summary>
        Public Function FindBy(Filter As CLS_ButtonInfo) As List(Of CLS_ButtonInfo)
            Dim dt = SqlHelper.ExecuteDatatable("SELECT * FROM dbButtons WHERE (@program IS NULL OR ProgramName = @program) AND (@section IS NULL OR ProgramSectionName = @section) " &
                "AND (@config = 0 OR IdConfiguracion = @config) AND (@prompt IS NULL OR Prompt = @prompt) ORDER BY Id", ConnectionString,
                SqlArg("@program", Filter.ProgramName), SqlArg("@section", Filter.ProgramSectionName), SqlArg("@config", Filter.IdConfiguracion), SqlArg("@prompt", Filter.Prompt))
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New CLS_ButtonInfo With {.Id = r("Id"), .ProgramName = r("ProgramName").ToString(),
                .ProgramSectionName = r("ProgramSectionName").ToString(), .IdConfiguracion = r("IdConfiguracion"), .Prompt = r("Prompt").ToString(),
                .Description = r("Description").ToString(), .ProcessType = r("ProcessType"), .MinetraOptionType = r("MinetraOptionType"), .Enabled = r("Enabled"),
                .ExeFullPath = r("ExeFullPath").ToString(), .ExeParameters = r("ExeParameters").ToString(), .IconPath = r("IconPath").ToString()}).ToList()
        End Function

        ''' <summary>Stores the image file as the icon of the saved button ButtonId.</summary>
        Public Sub UploadIconImageFile(ButtonId As Integer, ImagePath As String, UserInitials As String)
            SqlHelper.ExecuteNonQuery("INSERT INTO dbImages (FilePath, ImageData, UploadedBy, UploadDate) VALUES (@path, @data, @user, NOW()); UPDATE dbButtons SET IconImageId = LAST_INSERT_ID() WHERE Id = @button;",
                ConnectionString, SqlArg("@path", ImagePath), SqlArg("@data", File.ReadAllBytes(ImagePath)), SqlArg("@user", If(UserInitials, "")), SqlArg("@button", ButtonId))
        End Sub

        ''' <summary>Inserts or updates the button; returns its id.</summary>
        Public Function Save(Info As CLS_ButtonInfo) As Integer
            Dim values = {SqlArg("@id", Info.Id), SqlArg("@program", If(Info.ProgramName, "")), SqlArg("@section", If(Info.ProgramSectionName, "")), SqlArg("@config", Info.IdConfiguracion),
                SqlArg("@prompt", If(Info.Prompt, "")), SqlArg("@description", If(Info.Description, "")), SqlArg("@process", CInt(Info.ProcessType)), SqlArg("@option", CInt(Info.MinetraOptionType)),
                SqlArg("@enabled", Info.Enabled), SqlArg("@exe", If(Info.ExeFullPath, "")), SqlArg("@parameters", If(Info.ExeParameters, "")), SqlArg("@icon", Info.IconPath)}
            If Info.Id > 0 Then
                SqlHelper.ExecuteNonQuery("UPDATE dbButtons SET ProgramName = @program, ProgramSectionName = @section, IdConfiguracion = @config, Prompt = @prompt, Description = @description, " &
                    "ProcessType = @process, MinetraOptionType = @option, Enabled = @enabled, ExeFullPath = @exe, ExeParameters = @parameters, IconPath = @icon WHERE Id = @id", ConnectionString, values)
            Else
                Info.Id = Convert.ToInt32(SqlHelper.ExecuteScalar("INSERT INTO dbButtons (ProgramName, ProgramSectionName, IdConfiguracion, Prompt, Description, ProcessType, MinetraOptionType, Enabled, ExeFullPath, ExeParameters, IconPath) " &
                    "VALUES (@program, @section, @config, @prompt, @description, @process, @option, @enabled, @exe, @parameters, @icon); SELECT LAST_INSERT_ID();", ConnectionString, values))
            End If
            Return Info.Id
        End Function
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    Public Class CLS_eControlLayout_BAL
        ''' <summary>Stores the layout as the default one of its form, layout name and key.</summary>
        Public Sub SaveDefaultLayout(Info As CLS_eControlLayout_Info)
            Dim cs = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim values = {SqlArg("@form", Info.FormName), SqlArg("@layout", Info.LayoutName), SqlArg("@key", Info.ExtraKey), SqlArg("@xml", Info.LayoutXml)}
            SqlHelper.ExecuteNonQuery("UPDATE dbControlLayouts SET IsDefault = 0 WHERE FormName = @form AND LayoutName = @layout AND ExtraKey = @key", cs, values)
            Info.Id = Convert.ToInt32(SqlHelper.ExecuteScalar("INSERT INTO dbControlLayouts (FormName, LayoutName, ExtraKey, IsDefault, LayoutXml) VALUES (@form, @layout, @key, 1, @xml); SELECT LAST_INSERT_ID();", cs, values))
        End Sub
    End Class

    Public Class CLS_FuncionesGenerales_BAL
        Public Function LayoutExists(FormName As String, LayoutName As String, ExtraKey As Integer) As Boolean
            Return Convert.ToInt32(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM dbControlLayouts WHERE FormName = @form AND LayoutName = @layout AND ExtraKey = @key",
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, SqlArg("@form", FormName), SqlArg("@layout", LayoutName), SqlArg("@key", ExtraKey))) > 0
        End Function
    End Class

End Namespace
