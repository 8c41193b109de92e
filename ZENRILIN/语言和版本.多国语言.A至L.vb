Namespace ZENRILIN
Partial Public Class 语言和版本
    Partial Public Structure 多国语言

        ''' <summary>
        ''' Each preset is a Shared ReadOnly property that builds its value on every read. There is
        ''' no stored instance that a caller could change for everyone else.
        ''' </summary>
        Public Shared ReadOnly Property 阿拉伯文_以色列 As 多国语言
            Get
                ' A Structure variable needs no New. Both fields start as Nothing and are filled
                ' before Return, so each read hands back a fresh copy, and editing one copy never
                ' alters the preset.
                Dim 语言 As 多国语言
                语言._标识1 = "ar-IL"
                语言._名称1 = "Arabic (Israel)"
                ' Return hands the caller a copy of the local value, and every preset below
                ' repeats this build-then-return pattern with only the two strings changed.
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' Each code has a language part and a region part joined by a hyphen, with the language in
        ''' lowercase and the region in uppercase; "bg-BG" splits at the hyphen into language "bg"
        ''' and region "BG".
        ''' </summary>
        Public Shared ReadOnly Property 保加利亚文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "bg-BG"
                语言._名称1 = "Bulgarian (Bulgaria)"
                ' Building a value on every read stays cheap because both values are string
                ' literals, so a read only copies two string references into a new structure
                ' value.
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' If case is ignored, the presets are listed alphabetically by code, from "ar-IL" down to
        ''' "lv-LV". New entries should keep that order so the list stays easy to scan.
        ''' </summary>
        Public Shared ReadOnly Property 加泰罗尼亚文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "ca-ES"
                语言._名称1 = "Catalan (Spain)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 捷克文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "cs-CZ"
                语言._名称1 = "Czech (Czech Republic)"
                ' The name follows an English "Language (Region)" pattern, here "Czech (Czech
                ' Republic)", and is not written in the language it describes.
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 丹麦文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "da-DK"
                语言._名称1 = "Danish (Denmark)"
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' Under an ordinal sort, capital "D" (character code 68) comes before every lowercase
        ''' letter. So "De-AT" and "De-DE" would sort ahead of "ar-IL" instead of beside "de-CH".
        ''' </summary>
        Public Shared ReadOnly Property 德文_奥地利 As 多国语言
            Get
                ' Stored exactly as written, with a capital "D", unlike "de-CH". An ordinal string
                ' comparison with "de-AT" will not match, although CultureInfo accepts culture
                ' names in any case.
                Dim 语言 As 多国语言
                语言._标识1 = "De-AT"
                语言._名称1 = "German (Austria)"
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' Among these presets, a case-sensitive prefix test on "de-" matches only this one and
        ''' "de-LI". A case-insensitive test matches all four German presets.
        ''' </summary>
        Public Shared ReadOnly Property 德文_瑞士 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "de-CH"
                语言._名称1 = "German (Switzerland)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 德文_德国 As 多国语言
            Get
                ' Same capital "D" casing as "De-AT", so exact string comparisons must use "De-DE"
                ' as stored.
                Dim 语言 As 多国语言
                语言._标识1 = "De-DE"
                语言._名称1 = "German (Germany)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 德文_列支敦士登 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "de-LI"
                语言._名称1 = "German (Liechtenstein)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 希腊文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "el-GR"
                语言._名称1 = "Greek (Greece)"
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' "es-ES" and "es-US" share the language part "es", so code that keeps only the text
        ''' before the hyphen cannot tell these two presets apart.
        ''' </summary>
        Public Shared ReadOnly Property 西班牙文_西班牙 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "es-ES"
                语言._名称1 = "Spanish (Spain)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 西班牙文_美国 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "es-US"
                语言._名称1 = "Spanish (United States)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 芬兰文_芬兰 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "fi-FI"
                语言._名称1 = "Finnish (Finland)"
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' This is the first of four French presets. Only the region after the hyphen (BE, CA, CH
        ''' or FR) tells them apart.
        ''' </summary>
        Public Shared ReadOnly Property 法文_比利时 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "fr-BE"
                语言._名称1 = "French (Belgium)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 法文_加拿大 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "fr-CA"
                语言._名称1 = "French (Canada)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 法文_瑞士 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "fr-CH"
                语言._名称1 = "French (Switzerland)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 法文_法国 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "fr-FR"
                语言._名称1 = "French (France)"
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' "he-IL" shares the region "IL" with "ar-IL", so grouping presets by region puts the
        ''' Hebrew and Arabic entries together.
        ''' </summary>
        Public Shared ReadOnly Property 希伯来文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "he-IL"
                语言._名称1 = "Hebrew (Israel)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 印地文 As 多国语言
            Get
                ' This is the only code here with no region part, and its name likewise carries no
                ' region.
                Dim 语言 As 多国语言
                语言._标识1 = "hi"
                语言._名称1 = "Hindi"
                ' Splitting "hi" at a hyphen gives a single segment, so code that reads a region
                ' segment must handle its absence for this preset.
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 克罗里亚文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "hr-HR"
                语言._名称1 = "Croatian (Croatia)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 匈牙利文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "hu-HU"
                语言._名称1 = "Hungarian (Hungary)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 印度尼西亚文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "id-ID"
                语言._名称1 = "Indonesian (Indonesia)"
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' The region "CH" appears three times, in "de-CH", "fr-CH" and this preset, so looking up
        ''' a preset by region alone is ambiguous.
        ''' </summary>
        Public Shared ReadOnly Property 意大利文_瑞士 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "it-CH"
                语言._名称1 = "Italian (Switzerland)"
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' Together with "it-CH", this preset shares the language "it", so the same language-only
        ''' ambiguity applies here as with the Spanish and French presets.
        ''' </summary>
        Public Shared ReadOnly Property 意大利文_意大利 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "it-IT"
                语言._名称1 = "Italian (Italy)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 日文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "ja-JP"
                语言._名称1 = "Japanese (Japan)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 韩文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "ko-KR"
                语言._名称1 = "Korean (Korea)"
                Return 语言
            End Get
        End Property

        Public Shared ReadOnly Property 立陶宛文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "lt-LT"
                语言._名称1 = "Lithuanian (Lithuania)"
                Return 语言
            End Get
        End Property

        ''' <summary>
        ''' "lv-LV" sorts last among these codes. A new preset whose code sorts after it belongs
        ''' below this one to keep the alphabetical order.
        ''' </summary>
        Public Shared ReadOnly Property 拉脱维亚文 As 多国语言
            Get
                Dim 语言 As 多国语言
                语言._标识1 = "lv-LV"
                语言._名称1 = "Latvian (Latvia)"
                Return 语言
            End Get
        End Property

    End Structure
End Class
End Namespace
