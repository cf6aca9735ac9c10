/*
 * Holds one answer box's entered answer plus parallel lists of display texts, match patterns and
 * percents, one entry per answer.
 */
using System.Collections.Generic;

namespace tester
{
	class answerBox
	{
		public int id;
		public List<string> rightAnswerList;
		public string answer;
		public List<int> percentList;
		public List<string> regexList;

		public answerBox()
		{
			this.rightAnswerList = new List<string>();
			this.answer = "";
			this.regexList = new List<string>();
			this.percentList = new List<int>();
		}

	}
}
