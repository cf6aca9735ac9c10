/*
 * Reads a question node from questionControl, builds one answerBox per answers/answerBoxes/box
 * element and asks FormMain to create a text box or combo box for each. Scoring and right-answer
 * text then work on that list by box id, so readQuestion must run before answerAlignment or
 * getRightAnswer. Other methods format hint, explanation, answer and author text, either from the
 * current question or from a question chosen by index.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using System.Text.RegularExpressions;

namespace tester
{
	class testControl
	{
		public const int RETURN_OK = 0;
		public const int RETURN_NG = -1;
		public const int QUESTION_TYPE_CHOICE = 0;
		public const int QUESTION_TYPE_DESCRIPTION = 1;

		/// <summary>
		/// Index in this list equals answerBox.id and the id passed to FormMain when the input
		/// control was created; readQuestion replaces its contents.
		/// </summary>
		private List<answerBox> ansBoxList = new List<answerBox>();

		public int readQuestion(questionControl qus, FormMain fm)
		{
			int ret = RETURN_NG;
			// Cleared even when no next question exists, so afterwards every non-negative id fails
			// checkID.
			ansBoxList.Clear();

			XmlNode node = qus.getNextQuestion();

			if (node != null)
			{

				// question node
				string sentence = "";
				// The question node must contain question/sentence; its InnerText is read without
				// a null check.
				XmlNode sentenceNode = node.SelectSingleNode("question/sentence");
				sentence = sentenceNode.InnerText;
				sentenceStringRetouch(ref sentence, sentenceNode);

				fm.setQuestion(sentence);

				// answer
				displayAnswerBoxes(node, fm);

				ret = RETURN_OK;
			}

			return ret;
		}

		public string getCurrentQuestion(questionControl qus, int index)
		{
			string retStr = "";
			// Looks up by index and leaves ansBoxList untouched, unlike readQuestion.
			XmlNode node = qus.getIndexQuestion(index);

			if (node != null)
			{

				// question node
				XmlNode sentenceNode = node.SelectSingleNode("question/sentence");
				retStr = sentenceNode.InnerText;
				sentenceStringRetouch(ref retStr, sentenceNode);
			}

			return retStr;
		}

		public string getDesignateHint(questionControl qus, int index)
		{
			string retStr = "";
			XmlNode node = qus.getIndexQuestion(index);

			if (node != null)
			{
				// hint
				XmlNode hintNode = node.SelectSingleNode("hint/sentence");
				if (hintNode != null)
				{
					retStr = hintNode.InnerText;
					sentenceStringRetouch(ref retStr, hintNode);
				}
			}

			return retStr;

		}

		public string getDesignateExplanation(questionControl qus, int index)
		{
			string retStr = "";
			XmlNode node = qus.getIndexQuestion(index);

			if (node != null)
			{
				// explanation
				XmlNode explanationNode = node.SelectSingleNode("explanation/sentence");
				if (explanationNode != null)
				{
					retStr = explanationNode.InnerText;
					sentenceStringRetouch(ref retStr, explanationNode);
				}
			}

			return retStr;
		}

		public string getDesignateAnswer(questionControl qus, int index)
		{
			string retStr = "";
			XmlNode node = qus.getIndexQuestion(index);

			if (node != null)
			{
				// answers
				XmlNodeList ansNodeList = node.SelectNodes("answers/answerBoxes/box");

				if (ansNodeList != null)
				{
					foreach (XmlNode box in ansNodeList)
					{
						XmlElement elemBox = (XmlElement)box;
						// A caption made only of spaces gets no header line; otherwise the caption
						// is written as a bracketed header above its answers.
						if (elemBox.GetAttribute("caption").Replace(" ", "") != "")
						{
							retStr = retStr + "【" + elemBox.GetAttribute("caption") + "】" + "\r\n";
						}
						XmlNodeList ansList = box.SelectNodes("answer");
						foreach (XmlNode answer in ansList)
						{
							XmlElement ansEle = (XmlElement)answer;
							// Only each answer's text attribute is listed, not the pattern held in
							// its inner text.
							retStr = retStr + ansEle.GetAttribute("text") + "\r\n";
						}
					}

				}
			}

			return retStr;
		}

		private void sentenceStringRetouch(ref string str, XmlNode node)
		{
			// Only literal "<br/>" text is replaced; a child <br/> element adds nothing to
			// InnerText.
			str = str.Replace("<br/>", "\r\n");

			// link
			XmlElement elm = (XmlElement)node;
			string linkStr = elm.GetAttribute("link");
			string linkAttr = elm.GetAttribute("a");
			// With link="L" and a="A" the result is str + "\r\n\r\nA\r\nL\r\n"; without a it is
			// str + "\r\n\r\nL\r\n".
			if (linkStr != "")
			{
				if (linkAttr == "")
				{
					str += "\r\n\r\n" + linkStr;
				}
				else
				{
					str += "\r\n\r\n" + linkAttr + "\r\n" + linkStr;
				}
			}
			str += "\r\n";
		}

		public string getHint(questionControl qus)
		{
			string retStr = "";
			XmlNode node = qus.getCurrentQuestion();

			if (node != null)
			{
				// hint
				XmlNode hintNode = node.SelectSingleNode("hint/sentence");
				if (hintNode != null)
				{
					retStr = hintNode.InnerText;
					sentenceStringRetouch(ref retStr, hintNode);
				}
			}

			return retStr;
		}

		private int displayAnswerBoxes(XmlNode infoNode, FormMain fm)
		{
			int id = 0;

			XmlNodeList list = infoNode.SelectNodes("answers/answerBoxes/box");
			foreach (XmlNode box in list)
			{
				XmlElement elem = (XmlElement)box;

				answerBox ansBox = new answerBox();
				ansBox.id = id;

				// Any questionType other than "choice", including a missing attribute, takes the
				// text box branch, matching getQuestionType.
				string attr = elem.GetAttribute("questionType");
				switch (attr)
				{
					case "description":
					default:
						string caption = elem.GetAttribute("caption");
						// The length attribute must parse as an int, or int.Parse throws.
						int length = int.Parse(elem.GetAttribute("length"));

						XmlNodeList nodeList = box.SelectNodes("answer");
						foreach (XmlNode answer in nodeList)
						{
							XmlElement ans = (XmlElement)answer;
							ansBox.percentList.Add(int.Parse(ans.GetAttribute("percent")));
							ansBox.rightAnswerList.Add(ans.GetAttribute("text"));
							// Inner text is used as the regex; when empty, the display text itself
							// becomes the pattern, so any regex metacharacters in it take effect.
							if (answer.InnerText != "")
							{
								ansBox.regexList.Add(answer.InnerText);
							}
							else
							{
								ansBox.regexList.Add(ans.GetAttribute("text"));
							}
						}

						fm.createTextBox(caption, length, ansBox.id);

						break;

					case "choice":
						List<string> items = new List<string>();

						string val = elem.GetAttribute("val");
						// Items are not trimmed, so val="a, b" gives "a" and " b".
						string[] valitems = val.Split(',');
						foreach (string valitem in valitems)
						{
							items.Add(valitem);
						}

						XmlNodeList valNodeList = box.SelectNodes("answer");
						foreach (XmlNode valAnswer in valNodeList)
						{
							XmlElement valAns = (XmlElement)valAnswer;
							ansBox.percentList.Add(int.Parse(valAns.GetAttribute("percent")));
							ansBox.rightAnswerList.Add(valAns.GetAttribute("text"));
							if (valAnswer.InnerText != "")
							{
								ansBox.regexList.Add(valAnswer.InnerText);
							}
							else
							{
								ansBox.regexList.Add(valAns.GetAttribute("text"));
							}
						}


						fm.createComboBox(items, ansBox.id);
						break;
				}
				ansBoxList.Add(ansBox);
				// Incremented per box so ansBox.id matches its position in ansBoxList.
				id++;
			}

			return RETURN_OK;
		}

		public int answerAlignment(int id, string answer)
		{
			// Starts at 0, so an answer matching nothing scores 0, distinct from RETURN_NG (-1).
			int ret = 0;

			// Enter answer to the answer box.
			bool status = enterAnswer(id, answer);

			if (status == false)
			{
				return RETURN_NG;
			}
			
			// answer check
			foreach (answerBox ansBox in ansBoxList.GetRange(id, 1))
			{
				int count = 0;
				foreach (string pattern in ansBox.regexList)
				{
					// IsMatch is unanchored, so a pattern matching any substring counts; an
					// invalid pattern makes the Regex constructor throw.
					Regex regex = new Regex(pattern);
					if (regex.IsMatch(ansBox.answer))
					{
						// Every matching pattern adds its own percent, so patterns of 50 and 100
						// that both match give 150.
						ret += ansBox.percentList[count];
					}
					count++;
				}
			}

			return ret;
		}

		private bool enterAnswer(int id, string answer)
		{
			bool status = false;
			if (checkID(id) == true)
			{
				ansBoxList[id].answer = answer;
				status = true;
			}
			return status;
		}

		public int getRightAnswer(int id, ref string rightAnswer)
		{
			int ret = RETURN_NG;

			// Cleared first, so callers get an empty string on failure.
			rightAnswer = "";
			int lineCount = 0;
			int sumPercent = 0;

			if (checkID(id) == true)
			{
				for (int i = 0; i < ansBoxList[id].rightAnswerList.Count; i++)
				{

					// Builds at most three lines; entries after the third finished line are
					// skipped.
					if (lineCount < 3)
					{
						// Partial entries are joined until their running sum reaches 100; with
						// texts "a","b","c" and percents 50,50,100 the result is "ab\r\nc\r\n".
						if (ansBoxList[id].percentList[i] != 100)
						{
							rightAnswer += ansBoxList[id].rightAnswerList[i];
							sumPercent += ansBoxList[id].percentList[i];
							if (sumPercent >= 100)
							{
								rightAnswer += "\r\n";
								lineCount++;
								sumPercent = 0;
							}
						}
						else
						{
							rightAnswer += ansBoxList[id].rightAnswerList[i] + "\r\n";
							lineCount++;
							sumPercent = 0;
						}
					}

					// Set only inside the loop, so a box with no answers returns RETURN_NG.
					ret = RETURN_OK;
				}
			}

			return ret;
		}

		private bool checkID(int id)
		{
			bool ret = false;

			// Valid when id is below the box count.
			if (id < ansBoxList.Count)
			{
				ret = true;
			}

			return ret;
		}

		public string getExplanation(questionControl qus)
		{
			string retStr = "";
			XmlNode node = qus.getCurrentQuestion();
			if (node != null)
			{
				XmlNode exNode = node.SelectSingleNode("explanation/sentence");
				if (exNode != null)
				{
					retStr = exNode.InnerText;
					sentenceStringRetouch(ref retStr, exNode);
				}
			}
			return retStr;
		}

		public string getAuthor(questionControl qus)
		{
			string retStr = "";
			XmlNode node = qus.getCurrentQuestion();
			if (node != null)
			{
				XmlElement element = (XmlElement)node;
				// Empty when the question element has no author attribute.
				retStr = element.GetAttribute("author");
			}
			return retStr;
		}

		public int getQuestionType(questionControl qus)
		{
			string attr = "";
			XmlNode node = qus.getCurrentQuestion();
			if (node != null)
			{
				XmlNodeList list = node.SelectNodes("answers/answerBoxes/box");
				foreach (XmlNode box in list)
				{
					XmlElement elem = (XmlElement)box;

					attr = elem.GetAttribute("questionType");
					// One box that is not "choice" (shown as a text box) makes the whole question
					// descriptive. Otherwise choice is returned, including with no boxes or no
					// current question.
					if (attr != "choice")
					{
						return QUESTION_TYPE_DESCRIPTION;
					}
				}
			}
			return QUESTION_TYPE_CHOICE;
		}
	}
}
