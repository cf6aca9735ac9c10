/*
 * Loads a question XML file into one XmlDocument that the other methods read, checks it against an
 * embedded schema and against attribute rules for answer boxes, and steps through its info
 * elements with a 1-based position counter. openQuestion must succeed first, because only it sets
 * opendFile, and most methods return RETURN_NG, null or a default until then. Schema checking
 * reports through validationCallBack, which writes the try_result and gRet fields that
 * xmlSchemaVerify resets and then reads back. getNextQuestion advances the counter,
 * initializeQuestion rewinds it, and exportQuestion saves the document along with any edits
 * callers made to the nodes they were given.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;
using System.IO;
using System.Reflection;

namespace tester
{
    class questionControl
    {
        public const int RETURN_OK = 0;
        public const int RETURN_NG = -1;

        #region 変数
        /// <summary>
        /// Shared by every method, and handed out live by getXMLinstance, so outside edits show up
        /// in exportQuestion.
        /// </summary>
        XmlDocument qusXml = new XmlDocument();
        /// <summary>
        /// Collects the validation messages appended by validationCallBack during one
        /// xmlSchemaVerify run.
        /// </summary>
        String try_result = "";
        /// <summary>
        /// Written by the validation callback. The methods that declare a local gRet hide this
        /// field.
        /// </summary>
        private int gRet = RETURN_NG;

        /// <summary>
        /// Set only by a successful Load and never cleared afterwards.
        /// </summary>
        private Boolean opendFile = false;
        /// <summary>
        /// XPath position of the next info that getNextQuestion will return, starting at 1.
        /// </summary>
        private uint questionCount = 1;

        XmlNode currentQuestion;
        #endregion

        /// <summary>
        /// 設問ファイルを読み込む
        /// </summary>
        public int openQuestion(string fileFullPath, ref string result)
        {
            // Stays RETURN_NG when the file does not exist, and result is then left empty.
            int gRet = RETURN_NG;
            result = "";
            if (File.Exists(fileFullPath))
            {
                try
                {
                    // With no resolver, Load does not fetch external DTDs or entities that the
                    // file refers to.
                    qusXml.XmlResolver = null;
                    qusXml.Load(fileFullPath);
                    opendFile = true;
                    gRet = RETURN_OK;
                }
                catch (XmlException ex)
                {
                    // XmlException carries the line and column of malformed XML, and the message
                    // is both logged and returned to the caller.
                    errorUtility.writeErrLog(fileFullPath + "のオープンに失敗しました。発生行:" + ex.LineNumber + " 発生列:" + ex.LinePosition + " 内容:" + ex.Message, MethodInfo.GetCurrentMethod().Name);
                    result += fileFullPath + "のオープンに失敗しました。発生行:" + ex.LineNumber + " 発生列:" + ex.LinePosition + " 内容:" + ex.Message + "\r\n";
                }
                catch (Exception ex)
                {
                    errorUtility.writeErrLog(fileFullPath + "のオープンに失敗しました。" + ex.ToString(), MethodInfo.GetCurrentMethod().Name);
                    result += fileFullPath + "のオープンに失敗しました。" + ex.ToString() + "\r\n";
                }
            }
            return gRet;
        }

        /// <summary>
        /// XMLスキーマ適合性を確認する
        /// </summary>
        public int schemaVerify(ref string result)
        {
            if (opendFile)
            {
                return xmlSchemaVerify(qusXml, ref result);
            }
            else
            {
                return RETURN_NG;
            }
        }

        /// <summary>
        /// XMLスキーマのバリデーション
        /// </summary>
        private int xmlSchemaVerify(XmlDocument xml, ref string result)
        {
            XmlNodeReader nodeReader = new XmlNodeReader(xml);
            // Both fields are reset first, because the callback can only append text and set NG.
            this.gRet = RETURN_OK;
            this.try_result = "";

            try
            {
                // 設定値
                XmlReaderSettings set = new XmlReaderSettings();
                set.ValidationType = ValidationType.Schema;		// DTD指定はDTD, スキーマ指定はSchema

                // スキーマ定義を追加する
                XmlSchema schema = new XmlSchema();
                // A malformed embedded schema throws XmlSchemaException, which the catch below
                // turns into RETURN_NG.
                schema = System.Xml.Schema.XmlSchema.Read(new StringReader(tester.Properties.Resources.testerSchema1_0), null);
                set.Schemas.Add(schema);

                // バリデーション・エラー時・警告の発生時のイベント設定(設定しないと例外でストップ
                set.ValidationEventHandler += new System.Xml.Schema.ValidationEventHandler(validationCallBack);

                // もう一つのリーダーを作る
                XmlReader r = XmlReader.Create(nodeReader, set);

                // 無効なデータが存在しても止まらない
                while (r.Read())
                {
                }
                // try_resultに格納された文字列をresulに渡す
                result += this.try_result;
            }
            catch (XmlSchemaException schema_ex)
            {
                errorUtility.writeErrLog("行番号:" + schema_ex.LineNumber + " 内容:" + schema_ex.Message.ToString(), MethodInfo.GetCurrentMethod().Name);
                // Here the message gives only the line, because the schema comes from a string
                // resource.
                result += "・" + schema_ex.LineNumber + "行：" + schema_ex.Message + "\r\n";
                gRet = RETURN_NG;
            }
            return gRet;
        }

        /// <summary>
        /// XMLスキーマのバリデーション時に呼ばれるcallback処理
        /// </summary>
        private void validationCallBack(object sender, ValidationEventArgs e)
        {
            // With a handler attached, errors and warnings land here instead of throwing, so
            // reading goes on through the whole document.
            errorUtility.writeErrLog("内容=" + e.Message + " セベリティ:" + e.Severity, MethodInfo.GetCurrentMethod().Name);
            this.try_result += "・" + e.Message + " " + e.Severity + "\r\n";
            this.gRet = RETURN_NG;
        }

        /// <summary>
        /// 任意項目バリデーション
        /// </summary>
        public int optionalVerify(ref string result)
        {
            // Starts as OK and only ever turns NG, so every box is checked and all of the messages
            // add up in result.
            int gRet = RETURN_OK;

            if (opendFile == false)
            {
                return RETURN_NG;
            }

            // Matches each answer box under any info, at any depth in the document.
            XmlNodeList list = qusXml.SelectNodes(@"//info/answers/answerBoxes/box");
            foreach (XmlNode node in list)
            {
                XmlElement box = (XmlElement)node;
                switch (box.GetAttribute("questionType"))
                {
                    case "description":
                    // Any questionType other than "choice" also needs length, including an absent
                    // attribute, since GetAttribute returns "" for that.
                    default:
                        if (box.GetAttribute("length") == "")
                        {
                            errorUtility.writeErrLog("<box questionType=\"description\">要素に length属性が設定されていません。" + node.OuterXml.ToString(), MethodInfo.GetCurrentMethod().Name);
                            result += "<box questionType=\"description\">要素に length属性が設定されていません。\r\n" + node.OuterXml.ToString() + "\r\n";
                            gRet = RETURN_NG;
                        }
                        break;

                    case "choice":
                        // Present-but-empty and missing are treated alike, because both read as
                        // "".
                        if (box.GetAttribute("val") == "")
                        {
                            errorUtility.writeErrLog("<box questionType=\"choice\">要素に val属性が設定されていません。" + node.OuterXml.ToString(), MethodInfo.GetCurrentMethod().Name);
                            result += "<box questionType=\"choice\">要素に val属性が設定されていません。\r\n" + node.OuterXml.ToString() + "\r\n";
                            gRet = RETURN_NG;
                        }
                        break;
                }
            }
            return gRet;
        }

        /// <summary>
        /// 現在の設問を取得する
        /// </summary>
        public XmlNode getCurrentQuestion()
        {
            if (opendFile == false)
            {
                return null;
            }
            else
            {
                // Null until the first getNextQuestion call.
                return this.currentQuestion;
            }
        }

        /// <summary>
        /// 次の設問を取得する
        /// </summary>
        public XmlNode getNextQuestion()
        {
            if (opendFile == false)
            {
                return null;
            }

            try
            {
                // The parenthesised form picks the nth info in document order across the whole
                // file, whereas //info[n] would pick each info that is the nth among its siblings.
                this.currentQuestion = qusXml.SelectSingleNode("(//info)[" + questionCount + "]");
            }
            catch
            {
                return null;
            }
            // The count advances only when a question came back. For example, with three infos
            // the fourth call returns null and leaves questionCount at 4.
            if (this.currentQuestion != null)
            {
                questionCount++;
            }
            return this.currentQuestion;
        }

        /// <summary>
        /// 設問内容＋回答結果をファイルに出力する
        /// </summary>
        public void exportQuestion(string path)
        {
            // No opendFile check, so the document is saved in whatever state it is in.
            this.qusXml.Save(path);
        }

        /// <summary>
        /// 設問カウント値を初期化する
        /// </summary>
        public void initializeQuestion()
        {
            questionJump(1);
        }

        /// <summary>
        /// 指定した設問(info)までジャンプする
        /// </summary>
        private void questionJump(uint number)
        {
            // Only the position changes, and currentQuestion keeps the last node returned.
            this.questionCount = number;
        }

        /// <summary>
        /// 設問のkind、id、date、author、tag属性のリストを取得する
        /// </summary>
        public int getQuestionInformation(ref List<questionItem> qiList)
        {
            int gRet = RETURN_OK;
            // The list is cleared before the opendFile check, so a caller gets an empty list along
            // with RETURN_NG.
            qiList.Clear();
            
            if (opendFile == false)
            {
                return RETURN_NG;
            }

            XmlNodeList list = qusXml.SelectNodes(@"//info");
            foreach (XmlNode node in list)
            {
                XmlElement elem = (XmlElement)node;
                questionItem qd = new questionItem();

                // A missing attribute becomes "".
                qd.kind = elem.GetAttribute("kind");
                qd.id = elem.GetAttribute("id");
                qd.date = elem.GetAttribute("date");
                qd.author = elem.GetAttribute("author");
                qd.tag = elem.GetAttribute("tag");
                qiList.Add(qd);
            }
            return gRet;
        }

        /// <summary>
        /// 実行された回答数を取得する
        /// </summary>
        public uint getQuestionCount()
        {
            // Gives the number of questions handed out so far. For example, after two
            // getNextQuestion calls questionCount is 3 and 2 is returned, while at the start 1 is
            // returned unchanged.
            uint count = this.questionCount;
            if (this.questionCount != 1)
            {
                count--;
            }
            return count;
        }

        /// <summary>
        /// 指定したindexの設問情報を削除する
        /// </summary>
        public void removeQuestion(int index)
        {
            if (this.opendFile == false)
            {
                return;
            }

            // Positions below 1 never match in XPath, so they are skipped.
            if (index >= 1)
            {
                XmlNode info = qusXml.SelectSingleNode("(//info)[" + index + "]");

                if (info != null)
                {
                    // The info is removed from its own parent, which need not be the root. Later
                    // infos shift down one position, and questionCount is not adjusted.
                    info.ParentNode.RemoveChild(info);
                }
            }
        }

        public XmlNode getIndexQuestion(int index)
        {
            if (opendFile == false)
            {
                return null;
            }

            if (index >= 1)
            {
                // Uses the same document-order position as getNextQuestion.
                XmlNode info = qusXml.SelectSingleNode("(//info)[" + index + "]");
                if (info != null)
                {
                    return info;
                }
            }
            return null;
        }

        public Boolean getDescriptionAnswerChecked()
        {
            // The result is true when no file is open, when no descriptionAnswerCheck element
            // exists, or when its text is anything other than exactly "auto".
            Boolean check = true;

            if (opendFile == false)
            {
                return check;
            }

            XmlNode check_node = qusXml.SelectSingleNode(@"//descriptionAnswerCheck");
            if (check_node != null)
            {
                if (check_node.InnerText == "auto")
                {
                    check = false;
                }
            }
            return check;
        }

        /// <summary>
        /// 設問ファイル内の<info>要素をクローンし、リストへ格納し返却する
        /// </summary>
        public Boolean getCloneInfoElements(ref List<XmlNode> cloneList)
        {
            // No opendFile check. With no document loaded the list stays empty, and the result is
            // true in every case.
            bool ret = true;
            cloneList.Clear();

            XmlNodeList list = qusXml.SelectNodes(@"//info");
            foreach (XmlNode node in list)
            {
                // Clone copies the whole subtree, so the copies have no parent and editing them
                // leaves qusXml unchanged.
                XmlNode clone = node.Clone();
                cloneList.Add(clone);
            }
            return ret;
        }

        /// <summary>
        /// 設問ファイルのXmlDocumentインスタンスを返却する
        /// </summary>
        public XmlDocument getXMLinstance()
        {
            // The live document is returned, not a copy.
            return qusXml;
        }
    }
}
