''' <summary>
''' 処理名  :clsNodeManagement
''' 機能    :レシピ転送先ノード管理クラス
''' </summary>
Friend Class clsNodeManagement
   '----- メンバー変数定義 -----
   ''' <summary>(文字列)</summary>
   Private m_strNodeName As String

   ''' <summary>(数値)</summary>
   Private m_RecipeNumber As Integer

   ''' <summary>(数値)</summary>
   Private m_CsvFileNumber As Integer

   '-----------------------------------
   ''' <summary>ノード名称の設定及び取得します。</summary>
   ''' <value>ノード名称を設定します。</value>
   ''' <returns>ノード名称を返します。</returns>
   ''' <remarks></remarks>
   Public Property NodeName() As String
      Get
         'プロパティ値を返す
         Return m_strNodeName
      End Get
      Set(ByVal Value As String)
         'プロパティ値を設定
         m_strNodeName = Value
      End Set
   End Property

   '-----------------------------------
   ''' <summary>レシピ番号の設定及び取得します。</summary>
   ''' <value>レシピ番号を設定します。</value>
   ''' <returns>レシピ番号を返します。</returns>
   ''' <remarks></remarks>
   Public Property RecipeNumber() As Integer
      Get
         'プロパティ値を返す
         Return m_RecipeNumber
      End Get
      Set(ByVal Value As Integer)
         'プロパティ値を設定
         m_RecipeNumber = Value
      End Set
   End Property

   '-----------------------------------
   ''' <summary>CSVファイル番号の設定及び取得します。</summary>
   ''' <value>CSVファイル番号を設定します。</value>
   ''' <returns>CSVファイル番号を返します。</returns>
   ''' <remarks></remarks>
   Public Property CsvFileNumber() As Integer
      Get
         'プロパティ値を返す
         Return m_CsvFileNumber
      End Get
      Set(ByVal Value As Integer)
         'プロパティ値を設定
         m_CsvFileNumber = Value
      End Set
   End Property

End Class
