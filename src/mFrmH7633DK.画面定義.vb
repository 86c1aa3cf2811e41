' Builds and loads this form's screen definition, which is a set of comma-separated records held
' in mXml画面定義: one record per input field, check-box group, radio group and report header row,
' plus a printer name. subXML_NoFile fills every record with built-in defaults and writes the
' whole object to mstrXml画面定義_File, replacing any existing file. subXml_to_項目Data must run after
' mXml画面定義 holds data. It splits each record on commas and passes the pieces, with a fixed slot
' index, to per-kind converters that fill the shared gudt arrays and gstrPrinterNm.
' subチェックボックス定義変換処理 is the check-box converter, and it maps fixed field positions onto one
' gudtチェックボックス項目Data entry.
Partial Public Class mFrmH7633DK
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every record is a run of comma-terminated fields, so Split on the comma yields one extra
    ''' empty element after the last real field. Element 0 is always the placeholder text, and the
    ''' check-box converter skips it by reading from index 1. Split separates on commas alone, so
    ''' padding spaces inside a field stay part of that field.
    ''' </summary>
    Private Sub subXML_NoFile()

        '----------------------------------------------------------------------
        '機能      :readXML_fileありません
        ' 
        '返り値    :なし
        '引数      :なし
        '機能説明  : 
        '          :
        '出力値    :
        '備考      :未デバック
        '----------------------------------------------------------------------

        '新規に生成
        '+00000000001111111111222222222233333333334
        '+1234567890123456789012345678901234567890123456789012345678
        mXml画面定義.Xml名称 = _
         "Dummy," & _
         "Name           ," & _
         "Flag," & _
         "Key," & _
         "PosX," & _
         "PosY," & _
         "Inde," & _
         "Tabs," & _
         "Home," & _
         "Order," & _
         "Note," & _
         "NoteContents          ," & _
         "ToTxtFlag," & _
         "InitFrom," & _
         "     InitTo       ," & _
         "NnsMaxByte," & _
         "CopyFlag," & _
         "Memo1                                                      ," & _
         "Meno2             ,"


        ' Each item record from here on keeps the column order named in Xml名称 above: Dummy, Name,
        ' Flag, Key, PosX, PosY, Inde, Tabs, Home, Order, Note, NoteContents, ToTxtFlag, InitFrom,
        ' InitTo, NnsMaxByte, CopyFlag, Memo1, Meno2. That gives 19 fields plus the empty one
        ' after the final comma. The title record leaves Name and NoteContents blank and carries
        ' its heading text in the Memo1 position, with Home set to 0999.
        mXml画面定義.Xmlタイトル = _
         "Dummy," & _
         "           ," & _
         "0000," & _
         "000," & _
         "0000," & _
         "0000," & _
         "0000," & _
         "0000," & _
         "0999," & _
         "00000," & _
         "0000," & _
         "                      ," & _
         "000000000," & _
         "0000000000000," & _
         "0000000000000," & _
         "0000000000," & _
         "00000000," & _
         "発注入庫残集計                                    　   ," & _
         "                  ,"

        ' Traced by column: Name is the label text, Flag 0010, Key 003, PosX 0220, PosY 0100, Inde
        ' 0001, Tabs 0001, Home 0003. InitTo is 0000000099999 and NnsMaxByte is 0000000005, so the
        ' five-digit upper value matches the five-byte width. Memo1 holds the guidance message
        ' text.
        mXml画面定義.Xml店舗 = _
         "Dummy," & _
         "店舗*:　　　　 ," & _
         "0010," & _
         "003," & _
         "0220," & _
         "0100," & _
         "0001," & _
         "0001," & _
         "0003," & _
         "00001," & _
         "0000," & _
         "店舗                  ," & _
         "000000000," & _
         "0000000000000," & _
         "0000000099999," & _
         "0000000005," & _
         "00000001," & _
         "店舗を設定してください。　０－９９９９９                   ," & _
         "                  ,"


        ' Here Note is 0001 and NoteContents carries explanatory text. In records whose Note is
        ' 0000, NoteContents simply repeats the field's name.
        mXml画面定義.Xml年月 = _
         "Dummy," & _
         "未入庫*:       ," & _
         "0001," & _
         "000," & _
         "0220," & _
         "0150," & _
         "0002," & _
         "0001," & _
         "0900," & _
         "00000," & _
         "0001," & _
         "以降３ヶ月            ," & _
         "000000000," & _
         "0000000000000," & _
         "0000000999999," & _
         "0000000008," & _
         "00000000," & _
         "年月を設定してください。                                   ," & _
         "                  ,"

        ' Key 001 is shared with the five 年月日 records further down, so Key values are not unique
        ' across records. ToTxtFlag switches from 000000000 to 000000001 from this record on.
        mXml画面定義.Xml日付 = _
         "Dummy," & _
         "納期日付*:     ," & _
         "0000," & _
         "001," & _
         "0220," & _
         "0150," & _
         "0000," & _
         "0000," & _
         "0900," & _
         "00000," & _
         "0001," & _
         "最大６ヶ月            ," & _
         "000000001," & _
         "0000000000000," & _
         "0000099999999," & _
         "0000000010," & _
         "00000000," & _
         "納期日付を設定してください。                                   ," & _
         "                  ,"

        ' 大分類 and 分類 both sit at PosX 0220, PosY 0265. Among the layout columns, only Key (004 vs
        ' 005) and Home (0007 vs 0006) differ between them.
        mXml画面定義.Xml大分類 = _
         "Dummy," & _
         "大分類*:     ," & _
         "0000," & _
         "004," & _
         "0220," & _
         "0265," & _
         "0000," & _
         "0000," & _
         "0007," & _
         "00000," & _
         "0000," & _
         "大分類                ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000009999," & _
         "0000000004," & _
         "00000001," & _
         "大分類を設定してください。　０－９９９９                   ," & _
         "                  ,"

        ' Same shape as 大分類, with a four-digit range 0 to 9999 matching NnsMaxByte 4.
        mXml画面定義.Xml分類 = _
         "Dummy," & _
         "分類*:         ," & _
         "0000," & _
         "005," & _
         "0220," & _
         "0265," & _
         "0000," & _
         "0000," & _
         "0006," & _
         "00000," & _
         "0000," & _
         "分類                  ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000009999," & _
         "0000000004," & _
         "00000001," & _
         "分類を設定してください。　０－９９９９                     ," & _
         "                  ,"

        ' Order is 00001 here, where the records above it use 00000.
        mXml画面定義.Xml部門 = _
         "Dummy," & _
         "部門１*:    　 ," & _
         "0000," & _
         "006," & _
         "0220," & _
         "0200," & _
         "0000," & _
         "0000," & _
         "0005," & _
         "00001," & _
         "0000," & _
         "部門                  ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000009999," & _
         "0000000004," & _
         "00000001," & _
         "部門を設定してください。　０－９９９９                     ," & _
         "                  ,"

        ' The Name field carries a 部門２ label, yet subXml_to_項目Data loads this member into slot 7.
        ' A record's slot therefore follows the member it is stored in, not its label.
        mXml画面定義.Xml仕入先 = _
         "Dummy," & _
         "部門２*:     ," & _
         "0000," & _
         "007," & _
         "0220," & _
         "0250," & _
         "0000," & _
         "0000," & _
         "0005," & _
         "00001," & _
         "0000," & _
         "仕入先                ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000000000," & _
         "0000000004," & _
         "00000001," & _
         "部門を設定してください。　０－９９９９                ," & _
         "                  ,"


        ' Like 店舗, Flag is 0010 with nonzero Inde and Tabs. The range runs to nine nines with
        ' NnsMaxByte 9.
        mXml画面定義.Xmlメーカー = _
         "Dummy," & _
         "ブランド*: ," & _
         "0010," & _
         "008," & _
         "0220," & _
         "0200," & _
         "0005," & _
         "0001," & _
         "0009," & _
         "00001," & _
         "0000," & _
         "メーカー              ," & _
         "000000001," & _
         "0000000000000," & _
         "0000999999999," & _
         "0000000009," & _
         "00000001," & _
         "ブランドを設定してください。　０－９９９９９９９９９       ," & _
         "                  ,"

        ' This is the widest numeric item: InitTo is thirteen nines and NnsMaxByte is 13.
        mXml画面定義.Xml商品 = _
         "Dummy," & _
         "商品*:         ," & _
         "0000," & _
         "010," & _
         "0220," & _
         "0415," & _
         "0000," & _
         "0000," & _
         "0101," & _
         "00001," & _
         "0000," & _
         "商品　　              ," & _
         "000000001," & _
         "0000000000000," & _
         "9999999999999," & _
         "0000000013," & _
         "00000001," & _
         "商品を設定してください。　０－９９９９９９９９９           ," & _
         "                  ,"

        ' PosY 0554 is the largest vertical position among the item records.
        mXml画面定義.Xml得意先 = _
         "Dummy," & _
         "得意先*:     ," & _
         "0000," & _
         "012," & _
         "0220," & _
         "0554," & _
         "0000," & _
         "0000," & _
         "0022," & _
         "00001," & _
         "0000," & _
         "得意先　              ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000999999," & _
         "0000000005," & _
         "00000001," & _
         "得意先を設定してください。　０－９９９９９９９９９         ," & _
         "                  ,"

        ' Key 011 is used here while 得意先 uses 012, so Key order does not follow slot order.
        mXml画面定義.Xml担当者 = _
         "Dummy," & _
         "担当者*:   　," & _
         "0000," & _
         "011," & _
         "0220," & _
         "0234," & _
         "0000," & _
         "0000," & _
         "0014," & _
         "00001," & _
         "0000," & _
         "担当者　　            ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000099999," & _
         "0000000005," & _
         "00000001," & _
         "担当者を設定してください。　０－９９９９９９９９９         ," & _
         "                  ,"

        ' This is the only numeric item record with a nonzero InitFrom (1). NoteContents lists the
        ' codes 1, 2 and 3, and NnsMaxByte is 1.
        mXml画面定義.Xmlクラス = _
         "Dummy," & _
         "   端数切上 :," & _
         "0000," & _
         "000," & _
         "0220," & _
         "0455," & _
         "0000," & _
         "0000," & _
         "0000," & _
         "00001," & _
         "0001," & _
         "1=なし 2=10円単位 3=100円単位     ," & _
         "000000000," & _
         "0000000000001," & _
         "0000000009999," & _
         "0000000001," & _
         "00000001," & _
         "端数切上げを設定してください。　１，２，３     ," & _
         "                  ,"

        ' CopyFlag is 00000000 here, as in the date records and テンダー, whereas most code records
        ' use 00000001.
        mXml画面定義.Xml委託 = _
         "Dummy," & _
         "順位指定 : 　　," & _
         "0001," & _
         "000," & _
         "0220," & _
         "0300," & _
         "0007," & _
         "0001," & _
         "0999," & _
         "00001," & _
         "0001," & _
         "０は全印刷            ," & _
         "000000000," & _
         "0000000000000," & _
         "0000000000999," & _
         "0000000005," & _
         "00000000," & _
         "順位を設定してください。　             　　　," & _
         "                  ,"

        ' Key 015 with Home 0000, a four-digit range up to 9999, and NnsMaxByte 7.
        mXml画面定義.Xmlレポート = _
         "Dummy," & _
         "売単価 : 　," & _
         "0000," & _
         "015," & _
         "0220," & _
         "0505," & _
         "0000," & _
         "0000," & _
         "0000," & _
         "00001," & _
         "0000," & _
         "レポート　            ," & _
         "000000000," & _
         "0000000000000," & _
         "0000000009999," & _
         "0000000007," & _
         "00000001," & _
         "売単価を設定してください。　０－９９９９  　　       ," & _
         "                  ,"

        ' Home 0999 is the same value the title record uses.
        mXml画面定義.Xmlレジ = _
         "Dummy," & _
         "レジ番号 :     ," & _
         "0000," & _
         "020," & _
         "0220," & _
         "0430," & _
         "0000," & _
         "0000," & _
         "0999," & _
         "00001," & _
         "0000," & _
         "レジ番号　            ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000009999," & _
         "0000000004," & _
         "00000001," & _
         "レジ番号を設定してください。　０－９９９９  　　      　　 ," & _
         "                  ,"

        ' This record is text-valued rather than numeric. InitFrom is blank spaces and InitTo is
        ' fifteen letter z, matching NnsMaxByte 15.
        mXml画面定義.Xml品番 = _
         "Dummy," & _
        "品番*: 　　　　," & _
         "0000," & _
         "021," & _
         "0220," & _
         "0436," & _
         "0000," & _
         "0000," & _
         "0030," & _
         "00001," & _
         "0000," & _
         "品番番号　            ," & _
         "000000001," & _
         "           ," & _
         "zzzzzzzzzzzzzzz," & _
         "0000000015," & _
         "00000001," & _
         "品番を設定してください。　　　　　　　　　　　　     　　  ," & _
         "                  ,"

        ' カラー shares Key 021 and position 0220/0436 with 品番; only Home (1308) and the range
        ' differ.
        mXml画面定義.Xmlカラー = _
         "Dummy," & _
         "カラー*: 　　," & _
         "0000," & _
         "021," & _
         "0220," & _
         "0436," & _
         "0000," & _
         "0000," & _
         "1308," & _
         "00001," & _
         "0000," & _
         "カラー　　            ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000000999," & _
         "0000000003," & _
         "00000001," & _
         "カラー番号を設定してください。　　　　　　　　　　　　     ," & _
         "                  ,"

        ' サイズ also uses Key 021, at PosY 0486, with a three-byte width.
        mXml画面定義.Xmlサイズ = _
         "Dummy," & _
         "サイズ*: 　　," & _
         "0000," & _
         "021," & _
         "0220," & _
         "0486," & _
         "0000," & _
         "0000," & _
         "1306," & _
         "00001," & _
         "0000," & _
         "サイズ                ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000009999," & _
         "0000000003," & _
         "00000001," & _
         "サイズ番号を設定してください。　　　　　　　　　　　　     ," & _
         "                  ,"

        ' Flag 0010 with Inde 0006 and Tabs 0001, following the pattern of 店舗 and メーカー.
        mXml画面定義.Xml季節 = _
         "Dummy," & _
         "季節*: 　　　  ," & _
         "0010," & _
         "021," & _
         "0220," & _
         "0250," & _
         "0006," & _
         "0001," & _
         "1303," & _
         "00001," & _
         "0000," & _
         "シーズン              ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000009999," & _
         "0000000004," & _
         "00000001," & _
         "季節番号を設定してください。　　　　　　　　　　　　   ," & _
         "                  ,"

        ' The 年月日 records all use Key 001, Note 0002, NoteContents 年月日, an eight-nine upper value
        ' and NnsMaxByte 8. They differ mainly by label, PosY and Order.
        mXml画面定義.Xml年月日 = _
         "Dummy," & _
         "  仕入期間*: ," & _
         "0000," & _
         "001," & _
         "0220," & _
         "0280," & _
         "0000," & _
         "0000," & _
         "0900," & _
         "00001," & _
         "0002," & _
         "年月日                ," & _
         "000000001," & _
         "0000000000000," & _
         "0000099999999," & _
         "0000000008," & _
         "00000000," & _
         "仕入対象期間を設定してください。                                 ," & _
         "                  ,"

        ' Same as 年月日 except the label, PosY 0265 and Order 00000.
        mXml画面定義.Xml年月日２ = _
         "Dummy," & _
         "売上期間*: ," & _
         "0000," & _
         "001," & _
         "0220," & _
         "0265," & _
         "0000," & _
         "0000," & _
         "0900," & _
         "00000," & _
         "0002," & _
         "年月日                ," & _
         "000000001," & _
         "0000000000000," & _
         "0000099999999," & _
         "0000000008," & _
         "00000000," & _
         "売上対象期間を設定してください。                                 ," & _
         "                  ,"

        ' Placed at PosY 0486.
        mXml画面定義.Xml年月日３ = _
         "Dummy," & _
         "年月日３*: ," & _
         "0000," & _
         "001," & _
         "0220," & _
         "0486," & _
         "0000," & _
         "0000," & _
         "0900," & _
         "00000," & _
         "0002," & _
         "年月日                ," & _
         "000000001," & _
         "0000000000000," & _
         "0000099999999," & _
         "0000000008," & _
         "00000000," & _
         "年月日を設定してください。                                 ," & _
         "                  ,"

        ' 年月日４ and 年月日５ are identical in every column except the Name label, so they occupy the
        ' same position 0220/0536.
        mXml画面定義.Xml年月日４ = _
         "Dummy," & _
         "年月日４*: ," & _
         "0000," & _
         "001," & _
         "0220," & _
         "0536," & _
         "0000," & _
         "0000," & _
         "0900," & _
         "00000," & _
         "0002," & _
         "年月日                ," & _
         "000000001," & _
         "0000000000000," & _
         "0000099999999," & _
         "0000000008," & _
         "00000000," & _
         "年月日を設定してください。                                 ," & _
         "                  ,"


        ' Copy of 年月日４ apart from the label; it is loaded into slot 24.
        mXml画面定義.Xml年月日５ = _
         "Dummy," & _
         "年月日５*: ," & _
         "0000," & _
         "001," & _
         "0220," & _
         "0536," & _
         "0000," & _
         "0000," & _
         "0900," & _
         "00000," & _
         "0002," & _
         "年月日                ," & _
         "000000001," & _
         "0000000000000," & _
         "0000099999999," & _
         "0000000008," & _
         "00000000," & _
         "年月日を設定してください。                                 ," & _
         "                  ,"

        ' Slot 27 is fed from this member. NoteContents enumerates the codes 0 to 4 as text, while
        ' InitTo and NnsMaxByte follow the five-digit pattern of 店舗.
        mXml画面定義.Xml店舗１ = _
            "Dummy," & _
            "店舗ｸﾞﾙｰﾌﾟ : ," & _
            "0000," & _
            "000," & _
            "0220," & _
            "0130," & _
            "0000," & _
            "0000," & _
            "0000," & _
            "00001," & _
            "0001," & _
            "0=個店 1=ｱﾙﾌｧ 2=ﾍﾞｰﾀ 3=ｶﾞﾝﾏ 4=全店         ," & _
            "000000000," & _
            "0000000000000," & _
            "0000000099999," & _
            "0000000005," & _
            "00000001," & _
            "店舗グループを設定してください。　０－４                   ," & _
            "                  ,"

        ' Home 1307 and CopyFlag 00000000, with a three-digit range up to 999.
        mXml画面定義.Xmlテンダー = _
         "Dummy," & _
         "テンダー*: ," & _
         "0000," & _
         "003," & _
         "0220," & _
         "0450," & _
         "0000," & _
         "0000," & _
         "1307," & _
         "00001," & _
         "0000," & _
         "テンダー              ," & _
         "000000001," & _
         "0000000000000," & _
         "0000000000999," & _
         "0000000003," & _
         "00000000," & _
         "テンダーを設定してください。　０－９９９                   ," & _
         "                  ,"

        ' The ToTxtFlag text has a trailing space, and InitFrom is an empty field, so the split
        ' yields "000000000 " and "" in those positions. InitTo is ten letter z, matching
        ' NnsMaxByte 10, and PosX is 0270 instead of 0220.
        mXml画面定義.Xmlカラー名称 = _
         "Dummy," & _
         "カラー名称 :," & _
         "0000," & _
         "012," & _
         "0270," & _
         "0353," & _
         "0000," & _
         "0000," & _
         "0000," & _
         "00000," & _
         "0000," & _
         "                   ," & _
         "000000000, " & _
         "," & _
         "zzzzzzzzzz," & _
         "0000000010," & _
         "00000001," & _
         "カラー名称を設定してください。　                               ," & _
         "                  ,"

        ' Same layout as カラー名称, one row lower at PosY 0378 with Key 013.
        mXml画面定義.Xmlサイズ名称 = _
         "Dummy," & _
         "サイズ名称 :," & _
         "0000," & _
         "013," & _
         "0270," & _
         "0378," & _
         "0000," & _
         "0000," & _
         "0000," & _
         "00000," & _
         "0000," & _
         "                   ," & _
         "000000000, " & _
         "," & _
         "zzzzzzzzzz," & _
         "0000000010," & _
         "00000001," & _
         "サイズ名称を設定してください。　                               ," & _
         "                  ,"



        ' Check-box records use their own layout. Index 1 is a flag, index 2 the group caption,
        ' and indexes 3 to 6 are X, Y, width and height. Indexes 7 to 38 hold eight groups of
        ' state, X, Y and caption, and the trailing comma adds an unread index 39. Here the first
        ' option's state is 2 and the next two are 1, the rest 0.
        mXml画面定義.Xmlチェック1 = _
         "Dummy,1," & _
         "印字対象    ," & _
         "220," & _
         "530," & _
         "590," & _
         "055," & _
         "2," & _
         "150," & _
         "020," & _
         "店別    ," & _
         "1," & _
         "300," & _
         "020," & _
         "指定店計," & _
         "1," & _
         "450," & _
         "020," & _
         "全店計  ," & _
         "0," & _
         "788," & _
         "024," & _
         "box4    ," & _
         "0," & _
         "588," & _
         "024," & _
         "box5    ," & _
         "0," & _
         "588," & _
         "024," & _
         "box6            ," & _
         "0," & _
         "588," & _
         "014," & _
         "box7," & _
         "0," & _
         "588," & _
         "014," & _
         "box8,"


        ' Only the first option has a nonzero state (1), so its flag becomes True but it does not
        ' start checked.
        mXml画面定義.Xmlチェック2 = _
         "Dummy,0," & _
         "０を印字する," & _
         "220," & _
         "500," & _
         "590," & _
         "062," & _
         "1," & _
         "152," & _
         "024," & _
         "数量０を印字する," & _
         "0," & _
         "388," & _
         "024," & _
         "店舗合計," & _
         "0," & _
         "588," & _
         "024," & _
         "box3    ," & _
         "0," & _
         "788," & _
         "024," & _
         "box4    ," & _
         "0," & _
         "588," & _
         "024," & _
         "box5    ," & _
         "0," & _
         "588," & _
         "024," & _
         "box6    ," & _
         "0," & _
         "588," & _
         "014," & _
         "box7," & _
         "0," & _
         "588," & _
         "014," & _
         "box8,"


        ' States run 0,1,0,1,1,1,1,1 and the options sit in one row, X stepping by 100 from 010 to
        ' 710 inside a 900-wide group.
        mXml画面定義.Xmlチェック3 = _
         "Dummy,0," & _
         "０を印字する," & _
         "220," & _
         "440," & _
         "900," & _
         "062," & _
         "0," & _
         "010," & _
         "024," & _
         "box1    ," & _
         "1," & _
         "110," & _
         "024," & _
         "box2    ," & _
         "0," & _
         "210," & _
         "024," & _
         "box3    ," & _
         "1," & _
         "310," & _
         "024," & _
         "box4    ," & _
         "1," & _
         "410," & _
         "024," & _
         "box5    ," & _
         "1," & _
         "510," & _
         "024," & _
         "box6    ," & _
         "1," & _
         "610," & _
         "024," & _
         "box7," & _
         "1," & _
         "710," & _
         "024," & _
         "box8,"

        ' Radio records follow the same 40-element positional shape as check-box records and are
        ' handed to subラジオボックス定義変換処理 with slots 1 to 3.
        mXml画面定義.Xmlラジオ1 = _
         "　Dummy,0," & _
         "発注／未入庫," & _
         "220," & _
         "410," & _
         "590," & _
         "055," & _
         "2," & _
         "150," & _
         "020," & _
         "発注　　," & _
         "1," & _
         "300," & _
         "020," & _
         "未入庫　," & _
         "0," & _
         "040," & _
         "080," & _
         "仕入数  ," & _
         "0," & _
         "040," & _
         "105," & _
         "仕入額  ," & _
         "0," & _
         "040," & _
         "130," & _
         "在庫数　," & _
         "0," & _
         "040," & _
         "155," & _
         "在庫額　        ," & _
         "0," & _
         "040," & _
         "180," & _
         "粗利益率," & _
         "0," & _
         "040," & _
         "205," & _
         "粗利益額,"


        ' The first option's state is 2 and the other seven are 1. All sit at X 040 with Y rising
        ' by 25 from 030 to 205.
        mXml画面定義.Xmlラジオ2 = _
         "　Dummy,0," & _
         "横軸項目    ," & _
         "220," & _
         "370," & _
         "590," & _
         "062," & _
         "2," & _
         "040," & _
         "030," & _
         "売上数  ," & _
         "1," & _
         "040," & _
         "055," & _
         "売上額  ," & _
         "1," & _
         "040," & _
         "080," & _
         "仕入数  ," & _
         "1," & _
         "040," & _
         "105," & _
         "仕入額  ," & _
         "1," & _
         "040," & _
         "130," & _
         "在庫数　," & _
         "1," & _
         "040," & _
         "155," & _
         "在庫額　        ," & _
         "1," & _
         "040," & _
         "180," & _
         "粗利益率," & _
         "1," & _
         "040," & _
         "205," & _
         "粗利益額,"


        ' States are 2,1 then six zeros. The first two options sit side by side at Y 020, and the
        ' next four stack at X 040 with Y 120, 160, 200 and 240.
        mXml画面定義.Xmlラジオ3 = _
         "　Dummy,0," & _
         "印字単位    ," & _
         "220," & _
         "470," & _
         "450," & _
         "055," & _
         "2," & _
         "150," & _
         "020," & _
         "部門　　," & _
         "1," & _
         "300," & _
         "020," & _
         "ブランド," & _
         "0," & _
         "040," & _
         "120," & _
         "月　次  ," & _
         "0," & _
         "040," & _
         "160," & _
         "４半期  ," & _
         "0," & _
         "040," & _
         "200," & _
         "年　次  ," & _
         "0," & _
         "040," & _
         "240," & _
         "期間指定        ," & _
         "0," & _
         "588," & _
         "014," & _
         "box7," & _
         "0," & _
         "588," & _
         "014," & _
         "box8,"


        ' After the placeholder come seven column titles; the remaining empty elements give the
        ' header converter blank titles for the rest of its positions.
        mXml画面定義.Xml帳票ヘッダーA = _
        "Dummy,月,日,ブランド,発注,入庫,残数,入庫率,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' Six column titles followed by empty elements, loaded as header 2.
        mXml画面定義.Xml帳票ヘッダーB = _
        "Dummy,店舗,店舗名称,ブランド,ブランド名称,数量,金額,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' Only the placeholder and empty elements, so every title position of header 3 is blank.
        mXml画面定義.Xml帳票ヘッダーC = _
        "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' Same as header C, loaded as header 4.
        mXml画面定義.Xml帳票ヘッダーD = _
        "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' subXml_to_項目Data copies this member unchanged into gstrPrinterNm, so the default written
        ' here is what that global receives.
        mXml画面定義.Xmlプリンター = ""

        ' Passing False as the append argument truncates any existing file, so each run replaces
        ' the whole definition with the defaults above. Shift_JIS is supplied as the writer's
        ' encoding for the Japanese text.
        Dim objStreamWriter As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        ' serializer receives the writer and the fully filled object, so every member must be
        ' assigned before this call to appear in the file.
        serializer.Serialize(objStreamWriter, mXml画面定義)

        ' Close flushes the writer's buffered text to the file and releases it.
        objStreamWriter.Close()
    End Sub

    ''' <summary>
    ''' Reads mXml画面定義, so it must run only after that object has been filled. Item records go to
    ''' slots 0 to 28, fixed by the literal index in each call, and moving a call or changing its
    ''' index changes which field receives which definition. Check-box, radio and header records
    ''' have separate slot numbers starting at 1. mintHome of slot 0 is assigned before slot 0 is
    ''' converted. The Command step parses mstrCommand, not a member of mXml画面定義.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        '----------------------------------------------------------------------
        '機能      :excel項目データの各項目に画面定義値を格納
        '返り値    :なし
        '引数      :なし
        '機能説明  : 
        '          :
        '出力値    :
        '備考      :未デバック
        '----------------------------------------------------------------------

        gudt項目Data(0).mintHome = 14  'ホームポジション

        '--------------------------------------------------------------------------------
        'ヘッダー情報の項目定義
        '--------------------------------------------------------------------------------
        '項目Index = 0 タイトル
        sub各項目定義変換処理(Split(mXml画面定義.Xmlタイトル, ","), 0)
        '項目Index = 1 店舗
        sub各項目定義変換処理(Split(mXml画面定義.Xml店舗, ","), 1)
        '項目Index = 2 年月
        sub各項目定義変換処理(Split(mXml画面定義.Xml年月, ","), 2)
        '項目Index = 3 日付
        sub各項目定義変換処理(Split(mXml画面定義.Xml日付, ","), 3)
        '項目Index = 4 大分類
        sub各項目定義変換処理(Split(mXml画面定義.Xml大分類, ","), 4)
        '項目Index = 5 分類
        sub各項目定義変換処理(Split(mXml画面定義.Xml分類, ","), 5)
        '項目Index = 6 部門
        sub各項目定義変換処理(Split(mXml画面定義.Xml部門, ","), 6)
        '項目Index = 7 仕入先
        sub各項目定義変換処理(Split(mXml画面定義.Xml仕入先, ","), 7)

        '項目Index = 8 メーカー
        sub各項目定義変換処理(Split(mXml画面定義.Xmlメーカー, ","), 8)
        '項目Index = 9 商品
        sub各項目定義変換処理(Split(mXml画面定義.Xml商品, ","), 9)
        '項目Index = 10 得意先
        sub各項目定義変換処理(Split(mXml画面定義.Xml得意先, ","), 10)
        '項目Index = 11 担当者
        sub各項目定義変換処理(Split(mXml画面定義.Xml担当者, ","), 11)
        '項目Index = 12 クラス
        sub各項目定義変換処理(Split(mXml画面定義.Xmlクラス, ","), 12)
        '項目Index = 13 委託
        sub各項目定義変換処理(Split(mXml画面定義.Xml委託, ","), 13)
        '項目Index = 14 レポート
        sub各項目定義変換処理(Split(mXml画面定義.Xmlレポート, ","), 14)
        '項目Index = 15 レジ
        sub各項目定義変換処理(Split(mXml画面定義.Xmlレジ, ","), 15)

        '項目Index = 16 品番
        sub各項目定義変換処理(Split(mXml画面定義.Xml品番, ","), 16)
        '項目Index = 17 カラー
        sub各項目定義変換処理(Split(mXml画面定義.Xmlカラー, ","), 17)
        '項目Index = 18 サイズ
        sub各項目定義変換処理(Split(mXml画面定義.Xmlサイズ, ","), 18)
        '項目Index = 19 季節
        sub各項目定義変換処理(Split(mXml画面定義.Xml季節, ","), 19)
        '項目Index = 20 年月日
        sub各項目定義変換処理(Split(mXml画面定義.Xml年月日, ","), 20)
        '項目Index = 21 年月日２
        sub各項目定義変換処理(Split(mXml画面定義.Xml年月日２, ","), 21)
        '項目Index = 22 年月日３
        sub各項目定義変換処理(Split(mXml画面定義.Xml年月日３, ","), 22)
        '項目Index = 23 年月日４
        sub各項目定義変換処理(Split(mXml画面定義.Xml年月日４, ","), 23)
        '項目Index = 24 年月日５
        sub各項目定義変換処理(Split(mXml画面定義.Xml年月日５, ","), 24)
        '項目Index = 25 カラー名称
        sub各項目定義変換処理(Split(mXml画面定義.Xmlカラー名称, ","), 25)
        '項目Index = 26 サイズ名称
        sub各項目定義変換処理(Split(mXml画面定義.Xmlサイズ名称, ","), 26)

        '項目Index = 27 店舗グループ
        sub各項目定義変換処理(Split(mXml画面定義.Xml店舗１, ","), 27)
        '項目Index = 28 テンダー
        sub各項目定義変換処理(Split(mXml画面定義.Xmlテンダー, ","), 28)



        '項目Index = 1 チェックボックス1 印字対象
        subチェックボックス定義変換処理(Split(mXml画面定義.Xmlチェック1, ","), 1)

        '項目Index = 2 チェックボックス2 数量０を印字する
        subチェックボックス定義変換処理(Split(mXml画面定義.Xmlチェック2, ","), 2)

        '項目Index = 3 チェックボックス3
        subチェックボックス定義変換処理(Split(mXml画面定義.Xmlチェック3, ","), 3)

        '項目Index = 1 ラジオボタン1 発注／未入庫
        subラジオボックス定義変換処理(Split(mXml画面定義.Xmlラジオ1, ","), 1)

        '項目Index = 2 ラジオボタン2 項目
        subラジオボックス定義変換処理(Split(mXml画面定義.Xmlラジオ2, ","), 2)

        '項目Index = 3 ラジオボタン3 印字単位
        subラジオボックス定義変換処理(Split(mXml画面定義.Xmlラジオ3, ","), 3)


        '--------------------'
        '帳票出力項目タイトル'
        '-------------------'
        'ヘッダー１ 
        sub帳票ヘッダー項目定義変換処理(Split(mXml画面定義.Xml帳票ヘッダーA, ","), 1)
        'ヘッダー２
        sub帳票ヘッダー項目定義変換処理(Split(mXml画面定義.Xml帳票ヘッダーB, ","), 2)
        'ヘッダー３
        sub帳票ヘッダー項目定義変換処理(Split(mXml画面定義.Xml帳票ヘッダーC, ","), 3)
        'ヘッダー４
        sub帳票ヘッダー項目定義変換処理(Split(mXml画面定義.Xml帳票ヘッダーD, ","), 4)


        ' Unlike the other members, the printer value is copied whole, without Split.
        gstrPrinterNm = mXml画面定義.Xmlプリンター


        'Command
        subＣｏｍｍａｎｄ項目定義変換処理(Split(mstrCommand, ","))

    End Sub


    ''' <summary>
    ''' Fills gudtチェックボックス項目Data(intI) from one split check-box record by fixed position, so strData
    ''' needs at least 39 elements (indexes 0 to 38). A shorter array raises an index error, and
    ''' non-numeric text in a numeric position makes CInt or CBool throw. Index 0 is never read.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        '----------------------------------------------------------------------
        '機能      :チェックボックス項目定義変換処理
        '返り値    :なし
        '引数      :なし
        '機能説明  : 
        '          :
        '出力値    :
        '備考      :
        '----------------------------------------------------------------------
        With gudtチェックボックス項目Data(intI)
            ' For Xmlチェック1 this is 1, and for Xmlチェック2 and Xmlチェック3 it is 0.
            .mintFlag = CInt(strData(1))
            ' The group caption is stored untrimmed, so padding such as the spaces after 印字対象 is
            ' kept, unlike the option captions below.
            .mstrGbxNm = strData(2)
            ' Bounds come from indexes 3 to 6. For Xmlチェック1 they are X 220, Y 530, width 590 and
            ' height 55, with CInt dropping the leading zero of 055.
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            ' CBool on a numeric string gives False for 0 and True for any other number, so state
            ' 1 and state 2 both set the flag; Xmlチェック1's "2" and "1" yield True, and "0" yields
            ' False.
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            ' Trim strips the padding, so a caption such as 店別 followed by spaces is stored as 店別.
            .mstrchkNm1 = Trim(strData(10))

            ' Each later group repeats the same four-field pattern, offset by 4: group n starts at
            ' index 3 + 4n, so group 2 starts at 11.
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = Trim(strData(14))


            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = Trim(strData(18))

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = Trim(strData(22))


            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = Trim(strData(26))


            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = Trim(strData(30))

            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = Trim(strData(34))

            ' Group 8 at indexes 35 to 38 is the last one read, and the empty element after the
            ' final comma is ignored.
            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = Trim(strData(38))


            ' A second pass reads the same state fields with CInt, and only the value 2 marks an
            ' option as checked. State 1 therefore means the flag is True but the option starts
            ' unchecked. An option whose state is not 2 keeps whatever _Chk value its entry
            ' already held.
            If CInt(strData(7)) = 2 Then
                ' With Xmlチェック1, index 7 holds 2, so this becomes True. With Xmlチェック2 it holds 1,
                ' and the value is left as it was.
                .mblnchkNm1_Chk = True
            End If
            If CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            End If
            If CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            End If
            If CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            End If
            If CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            End If
            If CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If
            If CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            End If
            If CInt(strData(35)) = 2 Then
                ' The eighth group's state is tested at index 35, the same position its flag was
                ' read from above.
                .mblnchkNm8_Chk = True
            End If
        End With

    End Sub

End Class
