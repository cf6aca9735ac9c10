/*
 * Record of a question's kind, id, date, author, tag and result, plus three result mark constants.
 */
namespace tester
{
	class questionItem
	{
		public const string POINT_ALL_RIGHT = "○";
		public const string POINT_HARF = "△";
		public const string POINT_ZERO = "×";

		public string kind = "";
		public string id = "";
		public string date = "";
		public string author = "";
		public string tag = "";
		public string result = "";
	}
}
