' Stand-in for the LORVAVEX framework's program menu (table DBNIVMEN00), ribbon
' (dbRibbonConfiguration) and client configuration (dbClientConfiguration) in the Estuder
' database, and for its image and file helpers (PROCNASA and EVRERA spellings).
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.BusinessLayer

    Public Class CLS_Image
        Public Shared Function ConvertImageToByteArray(Image As Image, Format As ImageFormat) As Byte()
            Using ms As New MemoryStream()
                Image.Save(ms, Format)
                Return ms.ToArray()
            End Using
        End Function
    End Class

    Public Class CLS_FileAccess
        Public Shared Sub WriteFile(FilePath As String, Data As Byte())
            File.WriteAllBytes(FilePath, Data)
        End Sub
    End Class

End Namespace

Namespace LORVAVEX.EVRERA.BusinessLayer

    Public Class CLS_Image
        Inherits LORVAVEX.PROCNASA.BusinessLayer.CLS_Image
    End Class

    Public Class CLS_FileAccess
        Inherits LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>Menu entries of a program: items (folders) and options that open a book, a subset or an executable.</summary>
    Public Class CLS_MENU
        ''' <summary>Adds a menu item under ParentId (0 = top level); returns its id.</summary>
        Public Function CreateMenuItem(ParentId As Integer, Caption As String, Description As String, ProgramCode As String) As Integer
            Return Insert(ParentId, Caption, Description, "MENU", 0, "", "", Nothing, "", ProgramCode, "")
        End Function

        ''' <summary>Adds an option that opens a book or a subset (OptionType "BOOK" / "SUBSET") with the id TargetId.</summary>
        Public Sub CreateMenuOption(ParentId As Integer, Caption As String, Description As String, OptionType As String, TargetId As Integer, Image As Byte(), Url As String, ProgramCode As String, Key As String)
            Insert(ParentId, Caption, Description, OptionType, TargetId, "", "", Image, Url, ProgramCode, Key)
        End Sub

        ''' <summary>Adds an option that starts an executable (OptionType "EXE") with its parameters.</summary>
        Public Sub CreateMenuOption(ParentId As Integer, Caption As String, Description As String, OptionType As String, ExeName As String, ExeParameters As String, Image As Byte(), Url As String, ProgramCode As String, Key As String)
            Insert(ParentId, Caption, Description, OptionType, 0, ExeName, ExeParameters, Image, Url, ProgramCode, Key)
        End Sub

        Private Function Insert(ParentId As Integer, Caption As String, Description As String, OptionType As String, TargetId As Integer, ExeName As String,
                                ExeParameters As String, Image As Byte(), Url As String, ProgramCode As String, Key As String) As Integer
            Return Convert.ToInt32(SqlHelper.ExecuteScalar("INSERT INTO DBNIVMEN00 (IDPADRE00, OPCION00, DESCRIPCION00, TIPO00, IDDESTINO00, EXE00, PARAMETROS00, IMAGEN00, URL00, PROGRAMCODE00, CLAVE00) " &
                "VALUES (@parent, @caption, @description, @type, @target, @exe, @parameters, @image, @url, @program, @key); SELECT LAST_INSERT_ID();",
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString, SqlArg("@parent", ParentId), SqlArg("@caption", Caption), SqlArg("@description", If(Description, "")),
                SqlArg("@type", OptionType), SqlArg("@target", TargetId), SqlArg("@exe", If(ExeName, "")), SqlArg("@parameters", If(ExeParameters, "")), SqlArg("@image", Image),
                SqlArg("@url", If(Url, "")), SqlArg("@program", If(ProgramCode, "")), SqlArg("@key", If(Key, ""))))
        End Function
    End Class

    ''' <summary>Ribbon of a program: pages, their groups and the items that open menu options.</summary>
    Public Class CLS_RibbonConfiguration
        Private Function Insert(ParentId As Integer, ItemType As String, Description As String, ProgramCode As String, Style As Integer, MenuOption As String) As Integer
            Return Convert.ToInt32(SqlHelper.ExecuteScalar("INSERT INTO dbRibbonConfiguration (ParentId, ItemType, Description, ProgramCode, Style, MenuOptionId) " &
                "VALUES (@parent, @type, @description, @program, @style, IFNULL((SELECT MAX(ID) FROM DBNIVMEN00 WHERE OPCION00 = @option AND PROGRAMCODE00 = @program), 0)); SELECT LAST_INSERT_ID();",
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString, SqlArg("@parent", ParentId), SqlArg("@type", ItemType), SqlArg("@description", Description),
                SqlArg("@program", If(ProgramCode, "")), SqlArg("@style", Style), SqlArg("@option", MenuOption)))
        End Function

        Public Function RibbonAddPage(Caption As String, ProgramCode As String) As Integer
            Return Insert(0, "PAGE", Caption, ProgramCode, 0, Nothing)
        End Function

        ''' <summary>Gives the page's groups the program code.</summary>
        Public Sub RibbonFixGroupProgramCode(PageId As Integer, ProgramCode As String)
            SqlHelper.ExecuteNonQuery("UPDATE dbRibbonConfiguration SET ProgramCode = @program WHERE ParentId = @page AND ItemType = 'GROUP'",
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString, SqlArg("@program", ProgramCode), SqlArg("@page", PageId))
        End Sub

        Public Function RibbonAddGroup(PageId As Integer, Style As Integer, Caption As String, ProgramCode As String) As Integer
            Return Insert(PageId, "GROUP", Caption, ProgramCode, Style, Nothing)
        End Function

        ''' <summary>Adds one item per caption, each opening the program's menu option of that caption.</summary>
        Public Sub RibbonAddItems(GroupId As Integer, Items As List(Of String), ProgramCode As String)
            For Each caption In Items
                Insert(GroupId, "ITEM", caption, ProgramCode, 0, caption)
            Next
        End Sub
    End Class

    Public Class CLS_ClientConfiguration
        ''' <summary>Makes the image file the background of the program's main window.</summary>
        Public Sub InstallBackgroundImage(ImagePath As String)
            SqlHelper.ExecuteNonQuery("INSERT INTO dbClientConfiguration (ConfigKey, ConfigValue, ImageData) VALUES ('BackgroundImage', @path, @data) " &
                "ON DUPLICATE KEY UPDATE ConfigValue = @path, ImageData = @data", LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString,
                SqlArg("@path", ImagePath), SqlArg("@data", File.ReadAllBytes(ImagePath)))
        End Sub
    End Class

End Namespace
