' Supplies ready-made country values of the nested 国家名称 structure, one shared read-only property
' per country, from Bulgaria through Germany. Every getter follows the same recipe: create a fresh
' 国家名称, put the English name in _英文名1, the pinyin reading of the Chinese name in _英文缩写1, and the
' Chinese characters in _中文名1, then return it. No state is shared between properties and no call
' order matters, because each getter builds its value from scratch on every read.
Namespace ZENRILIN

    Partial Public Class 语言和版本

        Partial Public Structure 国家名称

            ''' <summary>
            ''' 保加利亚 (bǎojiālìyǎ) n.Bulgaria.
            ''' </summary>
            Public Shared ReadOnly Property 保加利亚 As 国家名称
                Get
                    ' 国家名称 is a Structure, so New gives a zeroed value and any field not assigned
                    ' below keeps its default.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Bulgaria"
                    结果._英文缩写1 = "bǎo jiālìyǎ"
                    结果._中文名1 = "保加利亚"

                    ' Returning a structure hands back a copy, so callers that change it cannot
                    ' alter what later reads of 保加利亚 return.
                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 巴林 (Bālín) n.
            ''' </summary>
            Public Shared ReadOnly Property 巴林 As 国家名称
                Get
                    ' The summary above gives no English gloss; the English name comes only from
                    ' the assignment below.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Bahrain"
                    结果._英文缩写1 = "Bālín"
                    结果._中文名1 = "巴林"

                    ' Each read runs this getter again and yields a new, equal value rather than a
                    ' cached instance.
                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 布隆迪 (Bùlóngdí) n.Burundi.
            ''' </summary>
            Public Shared ReadOnly Property 布隆迪 As 国家名称
                Get
                    ' Despite its name, _英文缩写1 receives the tone-marked pinyin, here with
                    ' diacritics such as ù and ó, not a short code.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Burundi"
                    结果._英文缩写1 = "Bùlóngdí"
                    结果._中文名1 = "布隆迪"

                    ' Fields are set with no validation, so the three strings are exactly the
                    ' literals written here.
                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 贝宁 (Bèiníng)
            ''' </summary>
            Public Shared ReadOnly Property 贝宁 As 国家名称
                Get
                    ' Same pattern as the properties above; only the three literal strings differ.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Benin"
                    结果._英文缩写1 = "Bèiníng"
                    结果._中文名1 = "贝宁"

                    ' Code comparing pinyin must match the tone marks exactly, since "Beining"
                    ' without diacritics differs from the stored value.
                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 文莱 (Wénlái)
            ''' </summary>
            Public Shared ReadOnly Property 文莱 As 国家名称
                Get
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Brunei"
                    结果._英文缩写1 = "Wénlái"
                    结果._中文名1 = "文莱"

                    ' The pinyin and Chinese name describe the same country in two scripts, while
                    ' the English name is independent text.
                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 玻利维亚 (Bōlìwéiyà) n.Bolivia.
            ''' </summary>
            Public Shared ReadOnly Property 玻利维亚 As 国家名称
                Get
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Bolivia"
                    结果._英文缩写1 = "Bōlìwéiyà"
                    结果._中文名1 = "玻利维亚"

                    ' Like every property here, no lookup table is consulted; the value is
                    ' assembled inline.
                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 巴西 (Bāxī) n.Brazil.
            ''' </summary>
            Public Shared ReadOnly Property 巴西 As 国家名称
                Get
                    ' English names are stored in full, not as abbreviations, for most entries in
                    ' this file.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Brazil"
                    结果._英文缩写1 = "Bāxī"
                    结果._中文名1 = "巴西"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 博茨瓦纳 (Bócíwǎnà) n.Botswana.
            ''' </summary>
            Public Shared ReadOnly Property 博茨瓦纳 As 国家名称
                Get
                    ' The pinyin here carries several tone marks in one word, so string length in
                    ' characters exceeds the plain Latin spelling.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Botswana"
                    结果._英文缩写1 = "Bócíwǎnà"
                    结果._中文名1 = "博茨瓦纳"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 白俄罗斯 (Bái'éluósī); Belarus (Bèlárǔsī).
            ''' </summary>
            Public Shared ReadOnly Property 白俄罗斯 As 国家名称
                Get
                    ' The stored pinyin uses a typographic right single quotation mark between
                    ' syllables, unlike the plain apostrophe in the summary, so an ASCII
                    ' comparison will not match.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Belarus"
                    结果._英文缩写1 = "Bái’éluósī"
                    结果._中文名1 = "白俄罗斯"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 加拿大 (Jiānádà)
            ''' </summary>
            Public Shared ReadOnly Property 加拿大 As 国家名称
                Get
                    ' The pinyin here is for the Chinese name, not a transliteration of the
                    ' English name.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Canada"
                    结果._英文缩写1 = "Jiānádà"
                    结果._中文名1 = "加拿大"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 中非 (Zhōngfēi)
            ''' </summary>
            Public Shared ReadOnly Property 中非 As 国家名称
                Get
                    ' Unlike most entries, the English name is the short form "CAR" rather than a
                    ' spelled-out name.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "CAR"
                    结果._英文缩写1 = "Zhōngfēi"
                    结果._中文名1 = "中非"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 刚果 (Gāngguǒ)
            ''' </summary>
            Public Shared ReadOnly Property 刚果 As 国家名称
                Get
                    ' The English name is a single word with no qualifier, so it alone does not
                    ' distinguish between countries sharing that word.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Congo"
                    结果._英文缩写1 = "Gāngguǒ"
                    结果._中文名1 = "刚果"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 瑞士 (Ruìshì)
            ''' </summary>
            Public Shared ReadOnly Property 瑞士 As 国家名称
                Get
                    ' English and Chinese names here are unrelated in spelling, so no field can be
                    ' derived from another.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Switzerland"
                    结果._英文缩写1 = "Ruìshì"
                    结果._中文名1 = "瑞士"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 智利 (Zhìlì)
            ''' </summary>
            Public Shared ReadOnly Property 智利 As 国家名称
                Get
                    ' Tone marks are on every syllable, as in "Zhìlì", giving two accented
                    ' characters in five letters.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Chile"
                    结果._英文缩写1 = "Zhìlì"
                    结果._中文名1 = "智利"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 喀麦隆 (Kāmàilóng)
            ''' </summary>
            Public Shared ReadOnly Property 喀麦隆 As 国家名称
                Get
                    ' The pinyin begins with "K", so sorting by _英文缩写1 orders this entry
                    ' differently from sorting by English name.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Cameroon"
                    结果._英文缩写1 = "Kāmàilóng"
                    结果._中文名1 = "喀麦隆"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 中国 (Zhōngguó)
            ''' </summary>
            Public Shared ReadOnly Property 中国 As 国家名称
                Get
                    ' Built the same way as every other country here; nothing marks it as a
                    ' default or special entry.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "China"
                    结果._英文缩写1 = "Zhōngguó"
                    结果._中文名1 = "中国"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 哥伦比亚 (Gē lún bǐ yà)
            ''' </summary>
            Public Shared ReadOnly Property 哥伦比亚 As 国家名称
                Get
                    ' This pinyin keeps spaces between syllables, unlike most entries, so joined
                    ' spellings such as "Gēlúnbǐyà" will not compare equal.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Colombia"
                    结果._英文缩写1 = "Gē lún bǐ yà"
                    结果._中文名1 = "哥伦比亚"

                    ' The spaced pinyin is returned unchanged; no trimming or normalising happens
                    ' in this getter.
                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 哥斯达黎加 (Gēsīdálíjiā)
            ''' </summary>
            Public Shared ReadOnly Property 哥斯达黎加 As 国家名称
                Get
                    ' The English name contains a space, so code splitting on spaces would break
                    ' it into two tokens.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Costa Rica"
                    结果._英文缩写1 = "Gēsīdálíjiā"
                    结果._中文名1 = "哥斯达黎加"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 捷克 (Jié kè) n.Czech.
            ''' </summary>
            Public Shared ReadOnly Property 捷克 As 国家名称
                Get
                    ' The pinyin again uses a space between syllables, and the English name is the
                    ' adjective form "Czech".
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Czech"
                    结果._英文缩写1 = "Jié kè"
                    结果._中文名1 = "捷克"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 古巴 (Gǔbā) n.Cuba.
            ''' </summary>
            Public Shared ReadOnly Property 古巴 As 国家名称
                Get
                    ' Short two-syllable pinyin with tone marks on both syllables, matching the
                    ' summary exactly.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Cuba"
                    结果._英文缩写1 = "Gǔbā"
                    结果._中文名1 = "古巴"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 塞浦路斯 (Sāipǔlùsī) n.Cyprus.
            ''' </summary>
            Public Shared ReadOnly Property 塞浦路斯 As 国家名称
                Get
                    ' Four syllables of pinyin are written joined, without spaces, as with most
                    ' entries.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Cyprus"
                    结果._英文缩写1 = "Sāipǔlùsī"
                    结果._中文名1 = "塞浦路斯"

                    Return 结果
                End Get
            End Property

            ''' <summary>
            ''' 德国 (Déguó)
            ''' </summary>
            Public Shared ReadOnly Property 德国 As 国家名称
                Get
                    ' As with every getter here, the result is a fresh value; reading 德国 twice
                    ' gives two equal, independent copies.
                    Dim 结果 As New 国家名称

                    结果._英文名1 = "Germany"
                    结果._英文缩写1 = "Déguó"
                    结果._中文名1 = "德国"

                    Return 结果
                End Get
            End Property

        End Structure

    End Class

End Namespace
