/*
 * _safe_true copies dummy_struct.dummy_string, while _safe_false is never assigned and so stays
 * null.
 */
namespace msclr
{
    internal struct _detail_class
    {
        public static string _safe_true = dummy_struct.dummy_string;
        public static string _safe_false;

        public struct dummy_struct
        {
            public readonly static string dummy_string = "";
	    };
	};
};
