/*
 * Holds the display settings for a piece of text and where it goes: font color, family and size as
 * strings, a single text or a list of text, a time format string, a type code, two float ratios
 * and a RectangleBean. Every getter and setter reads or writes one field directly with no checks.
 * All fields except onSealTextList are public, so callers can use either the field or its
 * accessor.
 */
using System.Collections.Generic;

namespace BelreMex {
        public class ExtentionBean {
            /// <summary>
            /// These defaults stay until a setter or a direct assignment replaces them. Font values
            /// are kept as text, so "12" is never parsed as a number here.
            /// </summary>
            public string fontColor = "#000000";
            public string fontFamily = "1";
            public string fontSize = "12";
            public string onSealText;
            /// <summary>
            /// The only field without public access, and null until setOnSealTextList runs. The
            /// getter returns the stored list reference itself, so a caller who adds to it changes
            /// this object.
            /// </summary>
            private List<string> onSealTextList;

            /// <summary>
            /// Null until assigned. It is held by reference, so edits made through getRectangleBean
            /// show up here.
            /// </summary>
            public RectangleBean rectangleBean;
            public const long serialVersionUID = 15348666357221011L;
            public string timeFromat;

            /// <summary>
            /// Starts at 1. setType accepts any int, with no range check.
            /// </summary>
            public int type = 1;

            /// <summary>
            /// Both ratios start at 0, and nothing here limits their range.
            /// </summary>
            public float xRate;
            public float yRate;

            public string getFontColor () {
                return fontColor;
            }

            public string getFontFamily () {
                return fontFamily;
            }

            public string getFontSize () {
                return fontSize;
            }

            public string getOnSealText () {
                return onSealText;
            }

            public List<string> getOnSealTextList () {
                return onSealTextList;
            }

            public RectangleBean getRectangleBean () {
                return rectangleBean;
            }

            /// <summary>
            /// Returns whatever string was stored. Nothing in this class checks it against the
            /// three patterns in TimeTagFromat.
            /// </summary>
            public string getTimeFromat () {
                return timeFromat;
            }

            public int getType () {
                return type;
            }

            public float getxRate () {
                return xRate;
            }

            public float getyRate () {
                return yRate;
            }

            public void setFontColor (string fontColor) {
                this.fontColor = fontColor;
            }

            public void setFontFamily (string fontFamily) {
                this.fontFamily = fontFamily;
            }

            public void setFontSize (string fontSize) {
                this.fontSize = fontSize;
            }

            public void setOnSealText (string onSealText) {
                this.onSealText = onSealText;
            }

            public void setOnSealTextList (List<string> onSealTextList) {
                this.onSealTextList = onSealTextList;
            }

            public void setRectangleBean (RectangleBean rectangleBean) {
                this.rectangleBean = rectangleBean;
            }

            public void setTimeFromat (string timeFromat) {
                this.timeFromat = timeFromat;
            }

            public void setType (int type) {
                this.type = type;
            }

            public void setxRate (float xRate) {
                this.xRate = xRate;
            }

            public void setyRate (float yRate) {
                this.yRate = yRate;
            }
        }
    }
