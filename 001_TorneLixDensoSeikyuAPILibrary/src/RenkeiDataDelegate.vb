Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
''' <summary>
''' 連携データ編集処理を定義する関数ポインタ
''' </summary>
''' <param name="jigyoshoRenkeiData">更新する連携データ</param>
''' <param name="userID">共通Dialog操作者情報</param>
''' <returns>データが更新されればtrue,それ以外はfalse</returns>
''' <remarks></remarks>
Friend Delegate Function RenkeiDataDelegate(ByVal jigyoshoRenkeiData As Dictionary(Of String, String), ByVal userID As String) As Boolean
