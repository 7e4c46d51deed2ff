' Fills the module-level languageHashTable so that a numeric language code can be turned back into
' a readable language name. Each key is the code shown in hex beside its line. Each value is a
' display name, then " : ", then a language tag. The two special entries for automatic detection
' and for multiple languages have no tag part. The method clears the table before refilling it, so
' any lookup against the table gets full results only after this method has run.
Imports DocumentFormat.OpenXml.Packaging
Imports Ionic.Zip
Imports System.Drawing.Imaging
Imports System.Management.Automation
Imports System.Security.Cryptography
Imports OpenMcdf

Partial Module SharedCode

#Region "BuildLanguageHashTable"

  ''' <summary>
  '''   Builds the language hash table to look up the language name when all we have is the language code
  ''' </summary>
  Public Sub BuildLanguageHashTable()
    ' Clearing first lets the method be called more than once. Add throws when a key is already
    ' present, so a second build without this step would fail on the very first entry, key 0.
    languageHashTable.Clear()
    ' Key 0 is also the default value of an unset Integer, so a code that was never assigned
    ' resolves to this entry instead of being missing from the table. Unlike the language entries,
    ' this text has no " : " tag part. A caller that splits values on " : " gets only one piece
    ' here and must allow for that.
    languageHashTable.Add(0, "Detect language automatically") '0x0000
    ' Most languages come as a group: a neutral key below 0x0400 holding only the language, and
    ' regional keys whose low byte repeats it. Here 54 is 0x0036 and 1078 is 0x0436, so both share
    ' the low byte 0x36. The tag after " : " widens in step, from af to af-ZA.
    languageHashTable.Add(54, "Afrikaans : af") '0x0036
    languageHashTable.Add(1078, "Afrikaans (South Africa) : af-ZA") '0x0436
    languageHashTable.Add(28, "Albanian : sq") '0x001C
    languageHashTable.Add(1052, "Albanian (Albania) : sq-AL") '0x041C
    languageHashTable.Add(132, "Alsatian : gsw") '0x0084
    languageHashTable.Add(1156, "Alsatian (France) : gsw-FR") '0x0484
    languageHashTable.Add(94, "Amharic : am") '0x005E
    languageHashTable.Add(1118, "Amharic (Ethiopia) : am-ET") '0x045E
    ' The Arabic regional keys differ only above the low byte, which is 01 throughout, the same as
    ' the neutral key 1. Adding 0x0400 moves to the next region. For example, 0x0401 is Saudi
    ' Arabia, 0x0801 is Iraq and 0x0C01 is Egypt, and the sequence continues up to 0x4001 for
    ' Qatar.
    languageHashTable.Add(1, "Arabic : ar") '0x0001
    languageHashTable.Add(5121, "Arabic (Algeria) : ar-DZ") '0x1401
    languageHashTable.Add(15361, "Arabic (Bahrain) : ar-BH") '0x3C01
    languageHashTable.Add(3073, "Arabic (Egypt) : ar-EG") '0x0C01
    languageHashTable.Add(2049, "Arabic (Iraq) : ar-IQ") '0x0801
    languageHashTable.Add(11265, "Arabic (Jordan) : ar-JO") '0x2C01
    languageHashTable.Add(13313, "Arabic (Kuwait) : ar-KW") '0x3401
    languageHashTable.Add(12289, "Arabic (Lebanon) : ar-LB") '0x3001
    languageHashTable.Add(4097, "Arabic (Libya) : ar-LY") '0x1001
    languageHashTable.Add(6145, "Arabic (Morocco) : ar-MA") '0x1801
    languageHashTable.Add(8193, "Arabic (Oman) : ar-OM") '0x2001
    languageHashTable.Add(16385, "Arabic (Qatar) : ar-QA") '0x4001
    languageHashTable.Add(1025, "Arabic (Saudi Arabia) : ar-SA") '0x0401
    languageHashTable.Add(10241, "Arabic (Syria) : ar-SY") '0x2801
    languageHashTable.Add(7169, "Arabic (Tunisia) : ar-TN") '0x1C01
    languageHashTable.Add(14337, "Arabic (U.A.E.) : ar-AE") '0x3801
    languageHashTable.Add(9217, "Arabic (Yemen) : ar-YE") '0x2401
    languageHashTable.Add(43, "Armenian : hy") '0x002B
    languageHashTable.Add(1067, "Armenian (Armenia) : hy-AM") '0x042B
    languageHashTable.Add(77, "Assamese : as") '0x004D
    languageHashTable.Add(1101, "Assamese (India) : as-IN") '0x044D
    languageHashTable.Add(44, "Azerbaijani : az") '0x002C
    ' Script-only entries such as az-Cyrl and az-Latn use high keys, 0x742C and 0x782C, that carry
    ' no region. They therefore sit alongside the neutral 44 and the regional keys 2092 and 1068
    ' without colliding with any of them.
    languageHashTable.Add(29740, "Azerbaijani (Cyrillic) : az-Cyrl") '0x742C
    languageHashTable.Add(2092, "Azerbaijani (Cyrillic, Azerbaijan) : az-Cyrl-AZ") '0x082C
    languageHashTable.Add(30764, "Azerbaijani (Latin) : az-Latn") '0x782C
    languageHashTable.Add(1068, "Azerbaijani (Latin, Azerbaijan) : az-Latn-AZ") '0x042C
    languageHashTable.Add(69, "Bangla : bn") '0x0045
    languageHashTable.Add(2117, "Bangla (Bangladesh) : bn-BD") '0x0845
    languageHashTable.Add(1093, "Bangla (India) : bn-IN") '0x0445
    languageHashTable.Add(109, "Bashkir : ba") '0x006D
    languageHashTable.Add(1133, "Bashkir (Russia) : ba-RU") '0x046D
    languageHashTable.Add(45, "Basque : eu") '0x002D
    languageHashTable.Add(1069, "Basque (Basque) : eu-ES") '0x042D
    languageHashTable.Add(35, "Belarusian : be") '0x0023
    languageHashTable.Add(1059, "Belarusian (Belarus) : be-BY") '0x0423
    ' Bosnian, Croatian and Serbian all share the low byte 0x1A, so that byte alone does not
    ' identify the language. For Bosnia and Herzegovina, 0x141A is Bosnian Latin, 0x101A is
    ' Croatian and 0x181A is Serbian Latin. Only Croatian uses the plain neutral 26 (0x001A); the
    ' neutral Bosnian key here is 0x781A.
    languageHashTable.Add(30746, "Bosnian : bs") '0x781A
    languageHashTable.Add(25626, "Bosnian (Cyrillic) : bs-Cyrl") '0x641A
    languageHashTable.Add(8218, "Bosnian (Cyrillic, Bosnia and Herzegovina) : bs-Cyrl-BA") '0x201A
    languageHashTable.Add(26650, "Bosnian (Latin) : bs-Latn") '0x681A
    languageHashTable.Add(5146, "Bosnian (Latin, Bosnia and Herzegovina) : bs-Latn-BA") '0x141A
    languageHashTable.Add(126, "Breton : br") '0x007E
    languageHashTable.Add(1150, "Breton (France) : br-FR") '0x047E
    languageHashTable.Add(2, "Bulgarian : bg") '0x0002
    languageHashTable.Add(1026, "Bulgarian (Bulgaria) : bg-BG") '0x0402
    languageHashTable.Add(85, "Burmese : my") '0x0055
    languageHashTable.Add(1109, "Burmese (Myanmar) : my-MM") '0x0455
    languageHashTable.Add(3, "Catalan : ca") '0x0003
    languageHashTable.Add(1027, "Catalan (Catalan) : ca-ES") '0x0403
    ' These two keys share the low byte 0x5F with the Tamazight entries further down but carry a
    ' different display name. A lookup by key 95 returns the Tamazight name, not this one.
    languageHashTable.Add(1119, "Central Atlas Tamazight (Arabic, Morocco) : tzm-Arab-MA") '0x045F
    languageHashTable.Add(4191, "Central Atlas Tamazight (Tifinagh, Morocco) : tzm-Tfng-MA") '0x105F
    languageHashTable.Add(146, "Central Kurdish : ku") '0x0092
    languageHashTable.Add(31890, "Central Kurdish (Arabic) : ku-Arab") '0x7C92
    languageHashTable.Add(1170, "Central Kurdish (Iraq) : ku-Arab-IQ") '0x0492
    ' The two Cherokee values have the same display name and differ only in the tag. 0x045C
    ' carries a region and 0x7C5C carries only a script, so a list that shows just the name part
    ' would show Cherokee twice.
    languageHashTable.Add(92, "Cherokee : chr") '0x005C
    languageHashTable.Add(1116, "Cherokee (Cherokee) : chr-Cher-US") '0x045C
    languageHashTable.Add(31836, "Cherokee (Cherokee) : chr-Cher") '0x7C5C
    ' For Chinese, the plain low key 4 is labelled Simplified. The bare zh entry uses the high key
    ' 0x7804, and Traditional uses 0x7C04. A lookup for the generic language must therefore use
    ' 30724, not 4.
    languageHashTable.Add(30724, "Chinese : zh") '0x7804
    languageHashTable.Add(4, "Chinese (Simplified) : zh-Hans") '0x0004
    languageHashTable.Add(2052, "Chinese (Simplified, PRC) : zh-CN") '0x0804
    languageHashTable.Add(4100, "Chinese (Simplified, Singapore) : zh-SG") '0x1004
    languageHashTable.Add(31748, "Chinese (Traditional) : zh-Hant") '0x7C04
    languageHashTable.Add(3076, "Chinese (Traditional, Hong Kong S.A.R.) : zh-HK") '0x0C04
    languageHashTable.Add(5124, "Chinese (Traditional, Macao S.A.R.) : zh-MO") '0x1404
    languageHashTable.Add(1028, "Chinese (Traditional, Taiwan) : zh-TW") '0x0404
    languageHashTable.Add(131, "Corsican : co") '0x0083
    languageHashTable.Add(1155, "Corsican (France) : co-FR") '0x0483
    languageHashTable.Add(26, "Croatian : hr") '0x001A
    languageHashTable.Add(1050, "Croatian (Croatia) : hr-HR") '0x041A
    languageHashTable.Add(4122, "Croatian (Latin, Bosnia and Herzegovina) : hr-BA") '0x101A
    languageHashTable.Add(5, "Czech : cs") '0x0005
    languageHashTable.Add(1029, "Czech (Czech Republic) : cs-CZ") '0x0405
    languageHashTable.Add(6, "Danish : da") '0x0006
    languageHashTable.Add(1030, "Danish (Denmark) : da-DK") '0x0406
    languageHashTable.Add(140, "Dari : prs") '0x008C
    languageHashTable.Add(1164, "Dari (Afghanistan) : prs-AF") '0x048C
    languageHashTable.Add(101, "Divehi : dv") '0x0065
    languageHashTable.Add(1125, "Divehi (Maldives) : dv-MV") '0x0465
    languageHashTable.Add(19, "Dutch : nl") '0x0013
    languageHashTable.Add(2067, "Dutch (Belgium) : nl-BE") '0x0813
    languageHashTable.Add(1043, "Dutch (Netherlands) : nl-NL") '0x0413
    ' Dzongkha has only a regional entry. Its low byte 0x51 matches Tibetan (81, 0x0051), so key
    ' 81 returns Tibetan and there is no neutral Dzongkha key to fall back to.
    languageHashTable.Add(3153, "Dzongkha (Bhutan) : dz-BT") '0x0C51
    languageHashTable.Add(102, "Edo : bin") '0x0066
    languageHashTable.Add(1126, "Edo (Nigeria) : bin-NG") '0x0466
    ' Every English key ends in 0x09. 1033 is 0x0409 for the United States and 2057 is 0x0809 for
    ' the United Kingdom, so regions are told apart by the upper bits alone.
    languageHashTable.Add(9, "English : en") '0x0009
    languageHashTable.Add(3081, "English (Australia) : en-AU") '0x0C09
    languageHashTable.Add(10249, "English (Belize) : en-BZ") '0x2809
    languageHashTable.Add(4105, "English (Canada) : en-CA") '0x1009
    languageHashTable.Add(9225, "English (Caribbean) : en-CB") '0x2409
    languageHashTable.Add(15369, "English (Hong Kong SAR) : en-HK") '0x3C09
    languageHashTable.Add(16393, "English (India) : en-IN") '0x4009
    languageHashTable.Add(14345, "English (Indonesia) : en-ID") '0x3809
    languageHashTable.Add(6153, "English (Ireland) : en-IE") '0x1809
    languageHashTable.Add(8201, "English (Jamaica) : en-JM") '0x2009
    languageHashTable.Add(17417, "English (Malaysia) : en-MY") '0x4409
    languageHashTable.Add(5129, "English (New Zealand) : en-NZ") '0x1409
    languageHashTable.Add(13321, "English (Philippines) : en-PH") '0x3409
    languageHashTable.Add(18441, "English (Singapore) : en-SG") '0x4809
    languageHashTable.Add(7177, "English (South Africa) : en-ZA") '0x1C09
    languageHashTable.Add(11273, "English (Trinidad and Tobago) : en-TT") '0x2C09
    languageHashTable.Add(2057, "English (United Kingdom) : en-GB") '0x0809
    languageHashTable.Add(1033, "English (United States) : en-US") '0x0409
    languageHashTable.Add(12297, "English (Zimbabwe) : en-ZW") '0x3009
    languageHashTable.Add(37, "Estonian : et") '0x0025
    languageHashTable.Add(1061, "Estonian (Estonia) : et-EE") '0x0425
    languageHashTable.Add(56, "Faroese : fo") '0x0038
    languageHashTable.Add(1080, "Faroese (Faroe Islands) : fo-FO") '0x0438
    languageHashTable.Add(100, "Filipino : fil") '0x0064
    languageHashTable.Add(1124, "Filipino (Philippines) : fil-PH") '0x0464
    languageHashTable.Add(11, "Finnish : fi") '0x000B
    languageHashTable.Add(1035, "Finnish (Finland) : fi-FI") '0x040B
    languageHashTable.Add(12, "French : fr") '0x000C
    languageHashTable.Add(2060, "French (Belgium) : fr-BE") '0x080C
    languageHashTable.Add(11276, "French (Cameroon) : fr-CM") '0x2C0C
    languageHashTable.Add(3084, "French (Canada) : fr-CA") '0x0C0C
    ' Some tags use a numeric region, here 029, and later es-419, la-001, pap-029 and yi-001. The
    ' part after " : " is therefore not always a language plus a two-letter country.
    languageHashTable.Add(7180, "French (Caribbean) : fr-029") '0x1C0C
    languageHashTable.Add(9228, "French (Congo DRC) : fr-CD") '0x240C
    ' This display name, like the K’iche’ and Bokmål entries, contains characters outside plain
    ' ASCII. The source file's encoding must preserve them, or the stored text will change.
    languageHashTable.Add(12300, "French (Côte d’Ivoire) : fr-CI") '0x300C
    languageHashTable.Add(1036, "French (France) : fr-FR") '0x040C
    languageHashTable.Add(15372, "French (Haiti) : fr-HT") '0x3C0C
    languageHashTable.Add(5132, "French (Luxembourg) : fr-LU") '0x140C
    languageHashTable.Add(13324, "French (Mali) : fr-ML") '0x340C
    languageHashTable.Add(6156, "French (Monaco) : fr-MC") '0x180C
    languageHashTable.Add(14348, "French (Morocco) : fr-MA") '0x380C
    languageHashTable.Add(8204, "French (Reunion) : fr-RE") '0x200C
    languageHashTable.Add(10252, "French (Senegal) : fr-SN") '0x280C
    languageHashTable.Add(4108, "French (Switzerland) : fr-CH") '0x100C
    languageHashTable.Add(98, "Frisian : fy") '0x0062
    languageHashTable.Add(1122, "Frisian (Netherlands) : fy-NL") '0x0462
    languageHashTable.Add(103, "Fulah : ff") '0x0067
    ' The Fulah tags differ in shape: the Nigeria entry 0x0467 has no script, while the Senegal
    ' entry 0x0867 names Latin script. Code that parses the tag cannot rely on one fixed number of
    ' hyphen-separated parts.
    languageHashTable.Add(31847, "Fulah (Latin) : ff-Latn") '0x7C67
    languageHashTable.Add(2151, "Fulah (Latin, Senegal) : ff-Latn-SN") '0x0867
    languageHashTable.Add(1127, "Fulah (Nigeria) : ff-NG") '0x0467
    languageHashTable.Add(86, "Galician : gl") '0x0056
    languageHashTable.Add(1110, "Galician (Galician) : gl-ES") '0x0456
    languageHashTable.Add(55, "Georgian : ka") '0x0037
    languageHashTable.Add(1079, "Georgian (Georgia) : ka-GE") '0x0437
    languageHashTable.Add(7, "German : de") '0x0007
    languageHashTable.Add(3079, "German (Austria) : de-AT") '0x0C07
    languageHashTable.Add(1031, "German (Germany) : de-DE") '0x0407
    languageHashTable.Add(5127, "German (Liechtenstein) : de-LI") '0x1407
    languageHashTable.Add(4103, "German (Luxembourg) : de-LU") '0x1007
    languageHashTable.Add(2055, "German (Switzerland) : de-CH") '0x0807
    languageHashTable.Add(8, "Greek : el") '0x0008
    languageHashTable.Add(1032, "Greek (Greece) : el-GR") '0x0408
    languageHashTable.Add(111, "Greenlandic : kl") '0x006F
    languageHashTable.Add(1135, "Greenlandic (Greenland) : kl-GL") '0x046F
    languageHashTable.Add(116, "Guarani : gn") '0x0074
    languageHashTable.Add(1140, "Guarani (Paraguay) : gn-PY") '0x0474
    languageHashTable.Add(71, "Gujarati : gu") '0x0047
    languageHashTable.Add(1095, "Gujarati (India) : gu-IN") '0x0447
    languageHashTable.Add(104, "Hausa : ha") '0x0068
    languageHashTable.Add(31848, "Hausa (Latin) : ha-Latn") '0x7C68
    languageHashTable.Add(1128, "Hausa (Latin, Nigeria) : ha-Latn-NG") '0x0468
    languageHashTable.Add(117, "Hawaiian : haw") '0x0075
    languageHashTable.Add(1141, "Hawaiian (United States) : haw-US") '0x0475
    languageHashTable.Add(13, "Hebrew : he") '0x000D
    languageHashTable.Add(1037, "Hebrew (Israel) : he-IL") '0x040D
    languageHashTable.Add(57, "Hindi : hi") '0x0039
    languageHashTable.Add(1081, "Hindi (India) : hi-IN") '0x0439
    languageHashTable.Add(14, "Hungarian : hu") '0x000E
    languageHashTable.Add(1038, "Hungarian (Hungary) : hu-HU") '0x040E
    languageHashTable.Add(105, "Ibibio : ibb") '0x0069
    languageHashTable.Add(1129, "Ibibio (Nigeria) : ibb-NG") '0x0469
    languageHashTable.Add(15, "Icelandic : is") '0x000F
    languageHashTable.Add(1039, "Icelandic (Iceland) : is-IS") '0x040F
    languageHashTable.Add(112, "Igbo : ig") '0x0070
    languageHashTable.Add(1136, "Igbo (Nigeria) : ig-NG") '0x0470
    languageHashTable.Add(33, "Indonesian : id") '0x0021
    languageHashTable.Add(1057, "Indonesian (Indonesia) : id-ID") '0x0421
    ' Inuktitut has two script-level keys, 0x7C5D for Latin and 0x785D for Syllabics, each with
    ' its own Canadian regional key (0x085D and 0x045D). All five Inuktitut keys share the low
    ' byte 0x5D.
    languageHashTable.Add(93, "Inuktitut : iu") '0x005D
    languageHashTable.Add(31837, "Inuktitut (Latin) : iu-Latn") '0x7C5D
    languageHashTable.Add(2141, "Inuktitut (Latin, Canada) : iu-Latn-CA") '0x085D
    languageHashTable.Add(30813, "Inuktitut (Syllabics) : iu-Cans") '0x785D
    languageHashTable.Add(1117, "Inuktitut (Syllabics, Canada) : iu-Cans-CA") '0x045D
    languageHashTable.Add(60, "Irish : ga") '0x003C
    languageHashTable.Add(2108, "Irish (Ireland) : ga-IE") '0x083C
    languageHashTable.Add(52, "isiXhosa : xh") '0x0034
    languageHashTable.Add(1076, "isiXhosa (South Africa) : xh-ZA") '0x0434
    languageHashTable.Add(53, "isiZulu : zu") '0x0035
    languageHashTable.Add(1077, "isiZulu (South Africa) : zu-ZA") '0x0435
    languageHashTable.Add(16, "Italian : it") '0x0010
    languageHashTable.Add(1040, "Italian (Italy) : it-IT") '0x0410
    languageHashTable.Add(2064, "Italian (Switzerland) : it-CH") '0x0810
    languageHashTable.Add(17, "Japanese : ja") '0x0011
    languageHashTable.Add(1041, "Japanese (Japan) : ja-JP") '0x0411
    ' The neutral key 134 and the key 0x7C86 carry the same name text, K’iche’. Their values
    ' differ only in the tag, quc versus quc-Latn.
    languageHashTable.Add(134, "K’iche’ : quc") '0x0086
    languageHashTable.Add(31878, "K’iche’ : quc-Latn") '0x7C86
    languageHashTable.Add(1158, "K’iche’ (Guatemala) : quc-Latn-GT") '0x0486
    languageHashTable.Add(75, "Kannada : kn") '0x004B
    languageHashTable.Add(1099, "Kannada (India) : kn-IN") '0x044B
    languageHashTable.Add(113, "Kanuri : kr") '0x0071
    languageHashTable.Add(1137, "Kanuri (Nigeria) : kr-NG") '0x0471
    ' Here the key 0x0460, which is the neutral 96 plus 0x0400, is the script-level Perso-Arabic
    ' entry with no region. The Indian Devanagari form takes 0x0860.
    languageHashTable.Add(96, "Kashmiri : ks") '0x0060
    languageHashTable.Add(2144, "Kashmiri (Devanagari, India) : ks-Deva-IN") '0x0860
    languageHashTable.Add(1120, "Kashmiri (Perso-Arabic) : ks-Arab") '0x0460
    languageHashTable.Add(63, "Kazakh : kk") '0x003F
    languageHashTable.Add(1087, "Kazakh (Kazakhstan) : kk-KZ") '0x043F
    languageHashTable.Add(83, "Khmer : km") '0x0053
    languageHashTable.Add(1107, "Khmer (Cambodia) : km-KH") '0x0453
    languageHashTable.Add(135, "Kinyarwanda : rw") '0x0087
    languageHashTable.Add(1159, "Kinyarwanda (Rwanda) : rw-RW") '0x0487
    languageHashTable.Add(65, "Kiswahili : sw") '0x0041
    languageHashTable.Add(1089, "Kiswahili (Kenya) : sw-KE") '0x0441
    languageHashTable.Add(87, "Konkani : kok") '0x0057
    languageHashTable.Add(1111, "Konkani (India) : kok-IN") '0x0457
    languageHashTable.Add(18, "Korean : ko") '0x0012
    languageHashTable.Add(1042, "Korean (Korea) : ko-KR") '0x0412
    languageHashTable.Add(64, "Kyrgyz : ky") '0x0040
    languageHashTable.Add(1088, "Kyrgyz (Kyrgyzstan) : ky-KG") '0x0440
    languageHashTable.Add(84, "Lao : lo") '0x0054
    languageHashTable.Add(1108, "Lao (Lao P.D.R.) : lo-LA") '0x0454
    languageHashTable.Add(118, "Latin : la") '0x0076
    languageHashTable.Add(1142, "Latin (World) : la-001") '0x0476
    languageHashTable.Add(38, "Latvian : lv") '0x0026
    languageHashTable.Add(1062, "Latvian (Latvia) : lv-LV") '0x0426
    languageHashTable.Add(39, "Lithuanian : lt") '0x0027
    languageHashTable.Add(1063, "Lithuanian (Lithuania) : lt-LT") '0x0427
    ' Lower Sorbian shares the low byte 0x2E with Upper Sorbian further down. The plain neutral
    ' key 46 belongs to Upper Sorbian, so the bare dsb entry takes the high key 0x7C2E instead.
    languageHashTable.Add(31790, "Lower Sorbian : dsb") '0x7C2E
    languageHashTable.Add(2094, "Lower Sorbian (Germany) : dsb-DE") '0x082E
    languageHashTable.Add(110, "Luxembourgish : lb") '0x006E
    languageHashTable.Add(1134, "Luxembourgish (Luxembourg) : lb-LU") '0x046E
    ' This line has no hex note. 1071 is 0x042F, which shares the low byte 0x2F with the neutral
    ' 47 on the next line. The regional entry is added before the neutral one, which makes no
    ' difference to a keyed lookup.
    languageHashTable.Add(1071, "Macedonian (Former Yugoslav Republic of Macedonia) : mk-MK")
    languageHashTable.Add(47, "Macedonian (FYROM) : mk") '0x002F
    languageHashTable.Add(62, "Malay : ms") '0x003E
    languageHashTable.Add(2110, "Malay (Brunei Darussalam) : ms-BN") '0x083E
    languageHashTable.Add(1086, "Malay (Malaysia) : ms-MY") '0x043E
    languageHashTable.Add(76, "Malayalam : ml") '0x004C
    languageHashTable.Add(1100, "Malayalam (India) : ml-IN") '0x044C
    languageHashTable.Add(58, "Maltese : mt") '0x003A
    languageHashTable.Add(1082, "Maltese (Malta) : mt-MT") '0x043A
    languageHashTable.Add(88, "Manipuri : mni") '0x0058
    languageHashTable.Add(1112, "Manipuri (India) : mni-IN") '0x0458
    languageHashTable.Add(129, "Maori : mi") '0x0081
    languageHashTable.Add(1153, "Maori (New Zealand) : mi-NZ") '0x0481
    languageHashTable.Add(122, "Mapudungun : arn") '0x007A
    languageHashTable.Add(1146, "Mapudungun (Chile) : arn-CL") '0x047A
    languageHashTable.Add(78, "Marathi : mr") '0x004E
    languageHashTable.Add(1102, "Marathi (India) : mr-IN") '0x044E
    languageHashTable.Add(124, "Mohawk : moh") '0x007C
    languageHashTable.Add(1148, "Mohawk (Mohawk) : moh-CA") '0x047C
    languageHashTable.Add(80, "Mongolian : mn") '0x0050
    languageHashTable.Add(30800, "Mongolian (Cyrillic) : mn-Cyrl") '0x7850
    languageHashTable.Add(1104, "Mongolian (Cyrillic, Mongolia) : mn-MN") '0x0450
    languageHashTable.Add(31824, "Mongolian (Traditional Mongolian) : mn-Mong") '0x7C50
    languageHashTable.Add(3152, "Mongolian (Traditional Mongolian, Mongolia) : mn-Mong-MN") '0x0C50
    languageHashTable.Add(2128, "Mongolian (Traditional Mongolian, PRC) : mn-Mong-CN") '0x0850
    languageHashTable.Add(97, "Nepali : ne") '0x0061
    languageHashTable.Add(2145, "Nepali (India) : ne-IN") '0x0861
    languageHashTable.Add(1121, "Nepali (Nepal) : ne-NP") '0x0461
    ' The neutral 20 (0x0014) stands for Norwegian as a whole. Bokmål and Nynorsk each get their
    ' own high key, 0x7C14 and 0x7814, alongside their regional keys 0x0414 and 0x0814.
    languageHashTable.Add(20, "Norwegian : no") '0x0014
    languageHashTable.Add(31764, "Norwegian (Bokmål) : nb") '0x7C14
    languageHashTable.Add(30740, "Norwegian (Nynorsk) : nn") '0x7814
    languageHashTable.Add(1044, "Norwegian, Bokmål (Norway) : nb-NO") '0x0414
    languageHashTable.Add(2068, "Norwegian, Nynorsk (Norway) : nn-NO") '0x0814
    languageHashTable.Add(130, "Occitan : oc") '0x0082
    languageHashTable.Add(1154, "Occitan (France) : oc-FR") '0x0482
    languageHashTable.Add(72, "Odia : or") '0x0048
    languageHashTable.Add(1096, "Odia (India) : or-IN") '0x0448
    languageHashTable.Add(114, "Oromo : om") '0x0072
    languageHashTable.Add(1138, "Oromo (Ethiopia) : om-ET") '0x0472
    languageHashTable.Add(121, "Papiamento : pap") '0x0079
    languageHashTable.Add(1145, "Papiamento (Caribbean) : pap-029") '0x0479
    languageHashTable.Add(99, "Pashto : ps") '0x0063
    languageHashTable.Add(1123, "Pashto (Afghanistan) : ps-AF") '0x0463
    languageHashTable.Add(41, "Persian : fa") '0x0029
    languageHashTable.Add(1065, "Persian (Iran) : fa-IR") '0x0429
    languageHashTable.Add(21, "Polish : pl") '0x0015
    languageHashTable.Add(1045, "Polish (Poland) : pl-PL") '0x0415
    languageHashTable.Add(22, "Portuguese : pt") '0x0016
    languageHashTable.Add(1046, "Portuguese (Brazil) : pt-BR") '0x0416
    languageHashTable.Add(2070, "Portuguese (Portugal) : pt-PT") '0x0816
    ' Punjabi's neutral 70 carries no script, while 0x7C46 is the Arabic-script entry. The India
    ' key 0x0446 and the Pakistan key 0x0846 share the low byte 0x46 but are tagged with different
    ' scripts.
    languageHashTable.Add(70, "Punjabi : pa") '0x0046
    languageHashTable.Add(31814, "Punjabi (Arabic) : pa-Arab") '0x7C46
    languageHashTable.Add(1094, "Punjabi (India) : pa-IN") '0x0446
    languageHashTable.Add(2118, "Punjabi (Islamic Republic of Pakistan) : pa-Arab-PK") '0x0846
    languageHashTable.Add(107, "Quechua : quz") '0x006B
    languageHashTable.Add(1131, "Quechua (Bolivia) : quz-BO") '0x046B
    languageHashTable.Add(2155, "Quechua (Ecuador) : quz-EC") '0x086B
    languageHashTable.Add(3179, "Quechua (Peru) : quz-PE") '0x0C6B
    languageHashTable.Add(24, "Romanian : ro") '0x0018
    languageHashTable.Add(2072, "Romanian (Moldova) : ro-MD") '0x0818
    languageHashTable.Add(1048, "Romanian (Romania) : ro-RO") '0x0418
    languageHashTable.Add(23, "Romansh : rm") '0x0017
    languageHashTable.Add(1047, "Romansh (Switzerland) : rm-CH") '0x0417
    languageHashTable.Add(25, "Russian : ru") '0x0019
    languageHashTable.Add(2073, "Russian (Moldova) : ru-MD") '0x0819
    languageHashTable.Add(1049, "Russian (Russia) : ru-RU") '0x0419
    languageHashTable.Add(133, "Sakha : sah") '0x0085
    languageHashTable.Add(1157, "Sakha (Russia) : sah-RU") '0x0485
    ' All Sami keys end in 0x3B. Only Northern Sami uses the plain neutral 59; the other four
    ' variants use high keys from 0x703B to 0x7C3B. Regions come from the upper bits: for Northern
    ' Sami, 0x043B is Norway, 0x083B is Sweden and 0x0C3B is Finland.
    languageHashTable.Add(28731, "Sami (Inari) : smn") '0x703B
    languageHashTable.Add(31803, "Sami (Lule) : smj") '0x7C3B
    languageHashTable.Add(59, "Sami (Northern) : se") '0x003B
    languageHashTable.Add(29755, "Sami (Skolt) : sms") '0x743B
    languageHashTable.Add(30779, "Sami (Southern) : sma") '0x783B
    languageHashTable.Add(9275, "Sami, Inari (Finland) : smn-FI") '0x243B
    languageHashTable.Add(4155, "Sami, Lule (Norway) : smj-NO") '0x103B
    languageHashTable.Add(5179, "Sami, Lule (Sweden) : smj-SE") '0x143B
    languageHashTable.Add(3131, "Sami, Northern (Finland) : se-FI") '0x0C3B
    languageHashTable.Add(1083, "Sami, Northern (Norway) : se-NO") '0x043B
    languageHashTable.Add(2107, "Sami, Northern (Sweden) : se-SE") '0x083B
    languageHashTable.Add(8251, "Sami, Skolt (Finland) : sms-FI") '0x203B
    languageHashTable.Add(6203, "Sami, Southern (Norway) : sma-NO") '0x183B
    languageHashTable.Add(7227, "Sami, Southern (Sweden) : sma-SE") '0x1C3B
    languageHashTable.Add(79, "Sanskrit : sa") '0x004F
    languageHashTable.Add(1103, "Sanskrit (India) : sa-IN") '0x044F
    languageHashTable.Add(145, "Scottish Gaelic : gd") '0x0091
    languageHashTable.Add(1169, "Scottish Gaelic (United Kingdom) : gd-GB") '0x0491
    ' Serbian's neutral key is 0x7C1A, and its two scripts take 0x6C1A (Cyrillic) and 0x701A
    ' (Latin). The regional keys then split by script and country, for example 0x1C1A Cyrillic and
    ' 0x181A Latin for Bosnia and Herzegovina. These stay distinct from the Bosnian and Croatian
    ' keys that share the low byte 0x1A.
    languageHashTable.Add(31770, "Serbian : sr") '0x7C1A
    languageHashTable.Add(27674, "Serbian (Cyrillic) : sr-Cyrl") '0x6C1A
    languageHashTable.Add(7194, "Serbian (Cyrillic, Bosnia and Herzegovina) : sr-Cyrl-BA") '0x1C1A
    languageHashTable.Add(12314, "Serbian (Cyrillic, Montenegro) : sr-Cyrl-ME") '0x301A
    languageHashTable.Add(10266, "Serbian (Cyrillic, Serbia) : sr-Cyrl-RS") '0x281A
    languageHashTable.Add(28698, "Serbian (Latin) : sr-Latn") '0x701A
    languageHashTable.Add(6170, "Serbian (Latin, Bosnia and Herzegovina) : sr-Latn-BA") '0x181A
    languageHashTable.Add(11290, "Serbian (Latin, Montenegro) : sr-Latn-ME") '0x2C1A
    languageHashTable.Add(9242, "Serbian (Latin, Serbia) : sr-Latn-RS") '0x241A
    languageHashTable.Add(108, "Sesotho sa Leboa : nso") '0x006C
    languageHashTable.Add(1132, "Sesotho sa Leboa (South Africa) : nso-ZA") '0x046C
    languageHashTable.Add(50, "Setswana : tn") '0x0032
    languageHashTable.Add(2098, "Setswana (Botswana) : tn-BW") '0x0832
    languageHashTable.Add(1074, "Setswana (South Africa) : tn-ZA") '0x0432
    ' The Sindhi key 0x0459 is tagged Devanagari India, while the Arabic-script forms take 0x7C59
    ' and 0x0859. So the 0x0400 regional key here does not carry the same script as the
    ' script-level entry.
    languageHashTable.Add(89, "Sindhi : sd") '0x0059
    languageHashTable.Add(31833, "Sindhi (Arabic) : sd-Arab") '0x7C59
    languageHashTable.Add(1113, "Sindhi (Devanagari, India) : sd-Deva-IN") '0x0459
    languageHashTable.Add(2137, "Sindhi (Islamic Republic of Pakistan) : sd-Arab-PK") '0x0859
    languageHashTable.Add(91, "Sinhala : si") '0x005B
    languageHashTable.Add(1115, "Sinhala (Sri Lanka) : si-LK") '0x045B
    languageHashTable.Add(27, "Slovak : sk") '0x001B
    languageHashTable.Add(1051, "Slovak (Slovakia) : sk-SK") '0x041B
    languageHashTable.Add(36, "Slovenian : sl") '0x0024
    languageHashTable.Add(1060, "Slovenian (Slovenia) : sl-SI") '0x0424
    languageHashTable.Add(119, "Somali : so") '0x0077
    languageHashTable.Add(1143, "Somali (Somalia) : so-SO") '0x0477
    languageHashTable.Add(48, "Southern Sotho : st") '0x0030
    languageHashTable.Add(1072, "Southern Sotho (South Africa) : st-ZA") '0x0430
    ' Spanish has the longest run of regional keys, all ending in 0x0A. 3082 is 0x0C0A for Spain,
    ' 0x580A covers Latin America as a whole with the numeric tag es-419, and 0x540A is the United
    ' States.
    languageHashTable.Add(10, "Spanish : es") '0x000A
    languageHashTable.Add(11274, "Spanish (Argentina) : es-AR") '0x2C0A
    languageHashTable.Add(16394, "Spanish (Bolivia) : es-BO") '0x400A
    languageHashTable.Add(13322, "Spanish (Chile) : es-CL") '0x340A
    languageHashTable.Add(9226, "Spanish (Colombia) : es-CO") '0x240A
    languageHashTable.Add(5130, "Spanish (Costa Rica) : es-CR") '0x140A
    languageHashTable.Add(23562, "Spanish (Cuba) : es-CU") '0x5C0A
    languageHashTable.Add(7178, "Spanish (Dominican Republic) : es-DO") '0x1C0A
    languageHashTable.Add(12298, "Spanish (Ecuador) : es-EC") '0x300A
    languageHashTable.Add(17418, "Spanish (El Salvador) : es-SV") '0x440A
    languageHashTable.Add(4106, "Spanish (Guatemala) : es-GT") '0x100A
    languageHashTable.Add(18442, "Spanish (Honduras) : es-HN") '0x480A
    languageHashTable.Add(22538, "Spanish (Latin America) : es-419") '0x580A
    languageHashTable.Add(2058, "Spanish (Mexico) : es-MX") '0x080A
    languageHashTable.Add(19466, "Spanish (Nicaragua) : es-NI") '0x4C0A
    languageHashTable.Add(6154, "Spanish (Panama) : es-PA") '0x180A
    languageHashTable.Add(15370, "Spanish (Paraguay) : es-PY") '0x3C0A
    languageHashTable.Add(10250, "Spanish (Peru) : es-PE") '0x280A
    languageHashTable.Add(20490, "Spanish (Puerto Rico) : es-PR") '0x500A
    languageHashTable.Add(3082, "Spanish (Spain) : es-ES") '0x0C0A
    languageHashTable.Add(21514, "Spanish (United States) : es-US") '0x540A
    languageHashTable.Add(14346, "Spanish (Uruguay) : es-UY") '0x380A
    languageHashTable.Add(8202, "Spanish (Venezuela) : es-VE") '0x200A
    languageHashTable.Add(29, "Swedish : sv") '0x001D
    languageHashTable.Add(2077, "Swedish (Finland) : sv-FI") '0x081D
    languageHashTable.Add(1053, "Swedish (Sweden) : sv-SE") '0x041D
    languageHashTable.Add(90, "Syriac : syr") '0x005A
    languageHashTable.Add(1114, "Syriac (Syria) : syr-SY") '0x045A
    languageHashTable.Add(40, "Tajik : tg") '0x0028
    languageHashTable.Add(31784, "Tajik (Cyrillic) : tg-Cyrl") '0x7C28
    languageHashTable.Add(1064, "Tajik (Cyrillic, Tajikistan) : tg-Cyrl-TJ") '0x0428
    ' 0x005F is the neutral key for the group that also includes the Central Atlas entries added
    ' near the top. Looking up 95 returns this name, and its tag is tzm rather than any of the
    ' Central Atlas tags.
    languageHashTable.Add(95, "Tamazight : tzm") '0x005F
    languageHashTable.Add(31839, "Tamazight (Latin) : tzm-Latn") '0x7C5F
    languageHashTable.Add(2143, "Tamazight (Latin, Algeria) : tzm-Latn-DZ") '0x085F
    languageHashTable.Add(30815, "Tamazight (Tifinagh) : tzm-Tfng") '0x785F
    languageHashTable.Add(73, "Tamil : ta") '0x0049
    languageHashTable.Add(1097, "Tamil (India) : ta-IN") '0x0449
    languageHashTable.Add(2121, "Tamil (Sri Lanka) : ta-LK") '0x0849
    languageHashTable.Add(68, "Tatar : tt") '0x0044
    languageHashTable.Add(1092, "Tatar (Russia) : tt-RU") '0x0444
    languageHashTable.Add(74, "Telugu : te") '0x004A
    languageHashTable.Add(1098, "Telugu (India) : te-IN") '0x044A
    languageHashTable.Add(30, "Thai : th") '0x001E
    languageHashTable.Add(1054, "Thai (Thailand) : th-TH") '0x041E
    languageHashTable.Add(81, "Tibetan : bo") '0x0051
    languageHashTable.Add(1105, "Tibetan (PRC) : bo-CN") '0x0451
    languageHashTable.Add(115, "Tigrinya : ti") '0x0073
    languageHashTable.Add(2163, "Tigrinya (Eritrea) : ti-ER") '0x0873
    languageHashTable.Add(1139, "Tigrinya (Ethiopia) : ti-ET") '0x0473
    languageHashTable.Add(49, "Tsonga : ts") '0x0031
    languageHashTable.Add(1073, "Tsonga (South Africa) : ts-ZA") '0x0431
    languageHashTable.Add(31, "Turkish : tr") '0x001F
    languageHashTable.Add(1055, "Turkish (Turkey) : tr-TR") '0x041F
    languageHashTable.Add(66, "Turkmen : tk") '0x0042
    languageHashTable.Add(1090, "Turkmen (Turkmenistan) : tk-TM") '0x0442
    languageHashTable.Add(34, "Ukrainian : uk") '0x0022
    languageHashTable.Add(1058, "Ukrainian (Ukraine) : uk-UA") '0x0422
    languageHashTable.Add(46, "Upper Sorbian : hsb") '0x002E
    languageHashTable.Add(1070, "Upper Sorbian (Germany) : hsb-DE") '0x042E
    languageHashTable.Add(32, "Urdu : ur") '0x0020
    languageHashTable.Add(2080, "Urdu (India) : ur-IN") '0x0820
    languageHashTable.Add(1056, "Urdu (Islamic Republic of Pakistan) : ur-PK") '0x0420
    languageHashTable.Add(128, "Uyghur : ug") '0x0080
    languageHashTable.Add(1152, "Uyghur (PRC) : ug-CN") '0x0480
    ' Uzbek follows the two-script pattern: 0x7843 for Cyrillic and 0x7C43 for Latin, each with a
    ' single Uzbekistan key, 0x0843 and 0x0443.
    languageHashTable.Add(67, "Uzbek : uz") '0x0043
    languageHashTable.Add(30787, "Uzbek (Cyrillic) : uz-Cyrl") '0x7843
    languageHashTable.Add(2115, "Uzbek (Cyrillic, Uzbekistan) : uz-Cyrl-UZ") '0x0843
    languageHashTable.Add(31811, "Uzbek (Latin) : uz-Latn") '0x7C43
    languageHashTable.Add(1091, "Uzbek (Latin, Uzbekistan) : uz-Latn-UZ") '0x0443
    ' 0x0803 has the Catalan low byte 0x03, so it fits the same pattern as the Catalan regional
    ' key 0x0403. Its tag carries a variant after the region, giving three hyphen-separated parts.
    languageHashTable.Add(2051, "Valencian (Spain) : ca-ES-valencia") '0x0803 'this language is not defined in Windows, so I made up a code
    languageHashTable.Add(51, "Venda : ve") '0x0033
    languageHashTable.Add(1075, "Venda (South Africa) : ve-ZA") '0x0433
    languageHashTable.Add(42, "Vietnamese : vi") '0x002A
    languageHashTable.Add(1066, "Vietnamese (Vietnam) : vi-VN") '0x042A
    languageHashTable.Add(82, "Welsh : cy") '0x0052
    languageHashTable.Add(1106, "Welsh (United Kingdom) : cy-GB") '0x0452
    languageHashTable.Add(136, "Wolof : wo") '0x0088
    languageHashTable.Add(1160, "Wolof (Senegal) : wo-SN") '0x0488
    languageHashTable.Add(120, "Yi : ii") '0x0078
    languageHashTable.Add(1144, "Yi (PRC) : ii-CN") '0x0478
    languageHashTable.Add(61, "Yiddish : yi") '0x003D
    languageHashTable.Add(1085, "Yiddish (World) : yi-001") '0x043D
    languageHashTable.Add(106, "Yoruba : yo") '0x006A
    languageHashTable.Add(1130, "Yoruba (Nigeria) : yo-NG") '0x046A
    ' This key is far above 65535, the largest 16-bit value, so it cannot clash with any code
    ' above; the highest of those is 31890 (0x7C92). Like key 0, its value has no " : " tag part.
    languageHashTable.Add(9999999, "Multiple languages")
  End Sub

#End Region

End Module
