Option Explicit On
Option Strict On

''' <summary>
''' メッセージIDの列挙体を定義します。
''' </summary>
''' <remarks></remarks>
Friend Enum MessageID

    ''' <summary>
    ''' （1DSM0001E）
    ''' </summary>
    <LabeledEnum("(システムエラー)~CR{0}~CR{1}現象が解消されない場合は、請求ソフトのヘルプデスクにご連絡ください。~CR{2}")> _
    S1DSM0001E

    ''' <summary>
    ''' （1DSM0002E）
    ''' </summary>
    <LabeledEnum("エラーログの出力先は「{0}」です。~CR~CR(システムエラー内容)~CR{1}")> _
    S1DSM0002E

    ''' <summary>
    ''' （1DSM0003E）
    ''' </summary>
    <LabeledEnum("エラーログを出力できませんでした。~CR~CR(システムエラー内容)~CR{0}")> _
    S1DSM0003E

    ''' <summary>
    ''' （1DSM1001E）
    ''' </summary>
    <LabeledEnum("ディスクの空き容量が不足しています。~CR不要なファイルを削除または移動し、ディスクの空き容量を拡大してください。")> _
    S1DSM1001E

    ''' <summary>
    ''' （1DSM1002E）
    ''' </summary>
    <LabeledEnum("{0}を読み込む権限がありません。~CR「{1}」配下に読み込み権限を与えてください。~CRまたは、権限があるユーザでログインし直し、再度実行してください。")> _
    S1DSM1002E

    ''' <summary>
    ''' （1DSM1003E）
    ''' </summary>
    <LabeledEnum("{0}を書き込む権限がありません。~CR「{1}」配下に書き込み権限を与えてください。~CRまたは、権限があるユーザでログインし直し、再度実行してください。")> _
    S1DSM1003E

    ''' <summary>
    ''' （1DSM1004E）
    ''' </summary>
    <LabeledEnum("{0}を削除する権限がありません。~CR「{1}」配下に削除権限を与えてください。~CRまたは、権限があるユーザでログインし直し、再度実行してください。")> _
    S1DSM1004E

    ''' <summary>
    ''' （1DSM1005E）
    ''' </summary>
    <LabeledEnum("{0}の読み込みで異常が発生しました。")> _
    S1DSM1005E

    ''' <summary>
    ''' （1DSM1006E）
    ''' </summary>
    <LabeledEnum("{0}の書き込みで異常が発生しました。")> _
    S1DSM1006E

    ''' <summary>
    ''' （1DSM1007E）
    ''' </summary>
    <LabeledEnum("{0}の削除で異常が発生しました。")> _
    S1DSM1007E

    ''' <summary>
    ''' （1DSM1008E）
    ''' </summary>
    <LabeledEnum("{0}の操作で異常が発生しました。")> _
    S1DSM1008E

    ''' <summary>
    ''' （1DSM1009E）
    ''' </summary>
    <LabeledEnum("{0}は正しい形式ではありません。")> _
    S1DSM1009E

    ''' <summary>
    ''' （1DSM1010E）
    ''' </summary>
    <LabeledEnum("{0}が存在しません。~CR・{1}")>
    S1DSM1010E

    ''' <summary>
    ''' （1DSM1011E）
    ''' </summary>
    <LabeledEnum("{0}が既に存在します。~CR・{1}")>
    S1DSM1011E

    ''' <summary>
    ''' （1DSM2001E）
    ''' </summary>
    <LabeledEnum("{0}できません。~CRインターネットに接続してください。")> _
    S1DSM2001E

    ''' <summary>
    ''' （1CLM0015E）
    ''' </summary>
    <LabeledEnum("電子請求受付システムに接続できませんでした。~CRインターネットに接続されているか確認してください。")> _
    S1CLM0015E

    ''' <summary>
    ''' （1CLM0016E）
    ''' </summary>
    <LabeledEnum("通信時にエラーが発生しました。~CR再度、{0}してください。")> _
    S1CLM0016E

    ''' <summary>
    ''' （1CLM0022E
    ''' </summary>
    <LabeledEnum("プロキシ設定を取得できませんでした。~CRプロキシが正しく設定されているか確認してください。")> _
    S1CLM0022E

    ''' <summary>
    ''' （1ACM0001E）
    ''' </summary>
    <LabeledEnum("通信時にエラーが発生しました。~CR現在、電子請求受付システムが混み合っている可能性があります。~CRしばらく時間をおいて、{0}してください。")> _
    S1ACM0001E

    ''' <summary>
    ''' （1HIM0001E）
    ''' </summary>
    <LabeledEnum("ContentType：[{0}]は対応していません。")> _
    ContentType

    ''' <summary>
    ''' （1ACM0005E）
    ''' </summary>
    <LabeledEnum("コード：{0}~CRご迷惑をお掛けしています。~CR現在大変混み合っているか、メンテナンス中です。~CRしばらく経ってから、アクセスしてください。")> _
    S1DSM2002E

    ''' <summary>
    ''' （1DSM3001E）
    ''' </summary>
    <LabeledEnum("{0}に値を設定してください。")> _
    S1DSM3001E

    ''' <summary>
    ''' （1DSM3002E）
    ''' </summary>
    <LabeledEnum("{0}、{1}に値を設定してください。")> _
    S1DSM3002E

    ''' <summary>
    ''' （1DSM3003E）
    ''' </summary>
    <LabeledEnum("{0}は1件以上必須です。")>
    S1DSM3003E

    ''' <summary>
    ''' （1DSM3004E）
    ''' </summary>
    <LabeledEnum("{0}は{1}桁以下で設定してください。")> _
    S1DSM3004E

    ''' <summary>
    ''' （1DSM3005E）
    ''' </summary>
    <LabeledEnum("{0}は{1}桁で設定してください。")>
    S1DSM3005E

    ''' <summary>
    ''' （1DSM3006E）
    ''' </summary>
    <LabeledEnum("{0}には半角数字を設定してください。")>
    S1DSM3006E

    ''' <summary>
    ''' （1DSM3007E）
    ''' </summary>
    <LabeledEnum("{0}には半角英数字を設定してください。")>
    S1DSM3007E

    ''' <summary>
    ''' （1DSM3008E）
    ''' </summary>
    <LabeledEnum("{0}に設定された「{1}」は、JIS2004専用文字のため使用できません。")>
    S1DSM3008E

    ''' <summary>
    ''' （1DSM3009E）
    ''' </summary>
    <LabeledEnum("{0}は存在しない日付です。")> _
    S1DSM3009E

    ''' <summary>
    ''' （1DSM3010E）
    ''' </summary>
    <LabeledEnum("{0}は存在しない日時です。")> _
    S1DSM3010E

    ''' <summary>
    ''' （1DSM3011E）
    ''' </summary>
    <LabeledEnum("{0}が存在しません。~CR・{1}")>
    S1DSM3011E

    ''' <summary>
    ''' （1DSM3012E）
    ''' </summary>
    <LabeledEnum("{0}が空ではありません。~CR・{1}")>
    S1DSM3012E

    ''' <summary>
    ''' （1DSM3013E）
    ''' </summary>
    <LabeledEnum("{0}を読み込む権限がありません。~CR「{1}」配下に読み込み権限を与えてください。~CRまたは、権限があるユーザでログインし直し、再度実行してください。")>
    S1DSM3013E

    ''' <summary>
    ''' （1DSM3014E）
    ''' </summary>
    <LabeledEnum("{0}の形式が正しくありません。~CR正しい形式（{1}）で設定してください。")>
    S1DSM3014E

    ''' <summary>
    ''' （1DSM3015E）
    ''' </summary>
    <LabeledEnum("このメソッドは呼び出しできません。")>
    S1DSM3015E

    ''' <summary>
    ''' （1DSM3016E）
    ''' </summary>
    <LabeledEnum("{0}の拡張子は[{1}]形式で設定してください。")>
    S1DSM3016E

    ''' <summary>
    ''' （1DSM4001E）
    ''' </summary>
    <LabeledEnum("レコード数が不正です。~CR3レコード以上設定してください。")>
    S1DSM4001E

    ''' <summary>
    ''' （1DSM4002E）
    ''' </summary>
    <LabeledEnum("レコード種別が不正です。~CR先頭レコードは""1""、最終レコードは""3""、その他のレコードは""2""を設定してください。")>
    S1DSM4002E

    ''' <summary>
    ''' （1DSM4003E）
    ''' </summary>
    <LabeledEnum("レコード項目数が不正です。~CR{0}項目以上設定してください。")>
    S1DSM4003E

    ''' <summary>
    ''' （1DSM4004E）
    ''' </summary>
    <LabeledEnum("レコード項目数が不正です。~CR{0}項目を設定してください。")>
    S1DSM4004E

    ''' <summary>
    ''' （1DSM4005E）
    ''' </summary>
    <LabeledEnum("必須項目に値が設定されていません。~CR値を設定してください。")>
    S1DSM4005E

    ''' <summary>
    ''' （1DSM4006E）
    ''' </summary>
    <LabeledEnum("値の形式が不正です。~CR正しい形式（{0}）で設定してください。")>
    S1DSM4006E

    ''' <summary>
    ''' （1DSM4007E）
    ''' </summary>
    <LabeledEnum("事業所番号が引数と異なります。~CR同じ値を設定してください。")>
    S1DSM4007E

    ''' <summary>
    ''' （1DSM4008E）
    ''' </summary>
    <LabeledEnum("異なる処理対象年月が混在しています。~CR同じ値を設定してください。")>
    S1DSM4008E

    ''' <summary>
    ''' （1DSM4009E）
    ''' </summary>
    <LabeledEnum("ファイル管理番号に、""*TEST*""（テスト請求）とそれ以外が混在しています。~CR本番請求では""*TEST*""以外を設定してください。~CRテスト請求では""*TEST*""を設定してください。")>
    S1DSM4009E

    ''' <summary>
    ''' （1DSM4010E）
    ''' </summary>
    <LabeledEnum("データ種別が不正です。~CR正しい値を設定してください。")>
    S1DSM4010E

    ''' <summary>
    ''' （1DSM4011E）
    ''' </summary>
    <LabeledEnum("交換情報識別番号が不正です。~CR正しい値を設定してください。")>
    S1DSM4011E
    ''' <summary>
    ''' （1DSM4012E）
    ''' </summary>
    <LabeledEnum("レコード種別コードが不正です。~CR正しい値を設定してください。")>
    S1DSM4012E

    ''' <summary>
    ''' （1DSM4013E）
    ''' </summary>
    <LabeledEnum("指定されたファイルの文字コードがシフトJISではありません。")>
    S1DSM4013E

End Enum
