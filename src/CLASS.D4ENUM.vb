''' <summary>
''' Declares a numbered set of HTML editing command identifiers, nested in D4ENUM so callers refer
''' to them as D4ENUM.D4HTMLCMDSTR. The member names mirror MSHTML editing command names with an
''' HTMLCMD_ prefix. The type carries no logic, and each member has a fixed integer value.
''' </summary>
Public Class D4ENUM
    ''' <summary>
    ''' The underlying type is the default Integer. No member has the value 0, so a variable of this
    ''' type that is never assigned holds 0 and matches none of the named commands.
    ''' </summary>
    Enum D4HTMLCMDSTR
        ''' <summary>
        ''' The values run from 1 to 78 without gaps, in alphabetical order of command name. Each
        ''' value is written out, so changing the order of the lines does not change any number.
        ''' Inserting a new command in alphabetical order and renumbering the ones after it would
        ''' change values that other code may already store or compare.
        ''' </summary>
        HTMLCMD_2DPosition = 1
        HTMLCMD_AbsolutePosition = 2
        HTMLCMD_BackColor = 3
        HTMLCMD_BlockDirLTR = 4
        HTMLCMD_BlockDirRTL = 5
        HTMLCMD_Bold = 6
        HTMLCMD_BrowseMode = 7
        HTMLCMD_ClearAuthenticationCache = 8
        HTMLCMD_Copy = 9
        HTMLCMD_CreateBookmark = 10
        HTMLCMD_CreateLink = 11
        HTMLCMD_Cut = 12
        HTMLCMD_Delete = 13
        HTMLCMD_DirLTR = 14
        HTMLCMD_DirRTL = 15
        HTMLCMD_EditMode = 16
        HTMLCMD_FontName = 17
        HTMLCMD_FontSize = 18
        HTMLCMD_ForeColor = 19
        HTMLCMD_FormatBlock = 20
        HTMLCMD_Indent = 21
        HTMLCMD_InlineDirLTR = 22
        HTMLCMD_InlineDirRTL = 23
        HTMLCMD_InsertButton = 24
        HTMLCMD_InsertFieldset = 25
        HTMLCMD_InsertHorizontalRule = 26
        HTMLCMD_InsertIFrame = 27
        HTMLCMD_InsertImage = 28
        HTMLCMD_InsertInputButton = 29
        HTMLCMD_InsertInputCheckbox = 30
        HTMLCMD_InsertInputFileUpload = 31
        HTMLCMD_InsertInputHidden = 32
        HTMLCMD_InsertInputImage = 33
        HTMLCMD_InsertInputPassword = 34
        HTMLCMD_InsertInputRadio = 35
        HTMLCMD_InsertInputReset = 36
        HTMLCMD_InsertInputSubmit = 37
        HTMLCMD_InsertInputText = 38
        HTMLCMD_InsertMarquee = 39
        HTMLCMD_InsertOrderedList = 40
        HTMLCMD_InsertParagraph = 41
        HTMLCMD_InsertSelectDropdown = 42
        HTMLCMD_InsertSelectListbox = 43
        HTMLCMD_InsertTextArea = 44
        HTMLCMD_InsertUnorderedList = 45
        HTMLCMD_Italic = 46
        HTMLCMD_JustifyCenter = 47
        HTMLCMD_JustifyFull = 48
        HTMLCMD_JustifyLeft = 49
        HTMLCMD_JustifyNone = 50
        HTMLCMD_JustifyRight = 51
        HTMLCMD_LiveResize = 52
        HTMLCMD_MultipleSelection = 53
        HTMLCMD_Open = 54
        HTMLCMD_Outdent = 55
        HTMLCMD_OverWrite = 56
        HTMLCMD_Paste = 57
        HTMLCMD_PlayImage = 58
        HTMLCMD_Print = 59
        HTMLCMD_Redo = 60
        HTMLCMD_Refresh = 61
        HTMLCMD_RemoveFormat = 62
        HTMLCMD_RemoveParaFormat = 63
        HTMLCMD_SaveAs = 64
        HTMLCMD_SelectAll = 65
        HTMLCMD_SizeToControl = 66
        HTMLCMD_SizeToControlHeight = 67
        HTMLCMD_SizeToControlWidth = 68
        HTMLCMD_Stop = 69
        HTMLCMD_StopImage = 70
        HTMLCMD_StrikeThrough = 71
        HTMLCMD_Subscript = 72
        HTMLCMD_Superscript = 73
        HTMLCMD_UnBookmark = 74
        HTMLCMD_Underline = 75
        HTMLCMD_Undo = 76
        HTMLCMD_Unlink = 77
        HTMLCMD_Unselect = 78
        ''' <summary>
        ''' The two entries here step out of the alphabetical run. Their values are 88 and 99,
        ''' leaving 79 to 87 and 89 to 98 unassigned.
        ''' </summary>
        HTMLCMD_Gallanex = 88
        HTMLCMD_Zallelin = 99
    End Enum
End Class
