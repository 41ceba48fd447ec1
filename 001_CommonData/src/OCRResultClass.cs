/*
 * Holds OCR output as a three-level tree: the whole text plus a list of lines, each line with its
 * text and words, and each word with its text and bounding rectangle. Every member is a plain
 * get/set property over a private field, with no checks and no link between the Text values at
 * different levels.
 */
using System.Collections.Generic;
using System.Drawing;

namespace CommonData {
    // OCR解析結果用汎用クラス
    public class OCRResultClass {

        // 行クラス
        public class OCRResultLine {
            /// <summary>
            /// Stays null until assigned, because no constructor creates this list, so callers must
            /// set Words before adding to it.
            /// </summary>
            private List<OCRResultWord> _Words;
            public List<OCRResultWord> Words {
                get { return _Words; }
                set { _Words = value; }
            }

            private string _Text;
            public string Text {
                get { return _Text; }
                set { _Text = value; }
            }
        }

        // 単語クラス
        public class OCRResultWord {
            /// <summary>
            /// Rectangle is a value type, so the getter returns a copy; to change it, assign a
            /// whole new rectangle.
            /// </summary>
            private Rectangle _BoundingRect;
            public Rectangle BoundingRect {
                get { return _BoundingRect; }
                set { _BoundingRect = value; }
            }

            private string _Text;
            public string Text {
                get { return _Text; }
                set { _Text = value; }
            }
        }

        private List<OCRResultLine> _Lines;
        public List<OCRResultLine> Lines {
            get { return _Lines; }
            set { _Lines = value; }
        }

        // OCRの読み取り結果の文字列
        private string _Text;
        public string Text {
            get { return _Text; }
            set { _Text = value; }
        }

        /// <summary>
        /// Only Lines is initialized here; Text stays null until it is set.
        /// </summary>
        public OCRResultClass() {
            Lines = new List<OCRResultLine>();
        }
    }
}
