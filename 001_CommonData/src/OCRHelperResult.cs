/*
 * Gathers what was extracted from the OCR text of a document: the full text, document name, date,
 * invoice number, phone number, total amount, and rectangles to draw. Each extracted field has a
 * value, an Orign string and an is...Set flag. The constructor puts every value at an empty
 * default and every flag at false. Because the defaults can look like real data, callers should
 * test the flag, not the value. Dispose frees nothing.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;

namespace CommonData
{
    public class OCRHelperResult: IDisposable
    {
        private StringBuilder _AllText;

        private string _DocumentName;

        private bool _isDocumentNameSet;

        private DateTime _DocumentDate;

        private string _DocumentDateOrign;

        private bool _isDocumentDateSet;

        private string _InvoiceNo;

        private string _InvoiceNoOrign;

        private bool _isInvoiceNoSet;

        private string _Tel;

        private string _TelOrign;

        private bool _isTelSet;

        private decimal _TotalAmount;

        private string _TotalAmountOrign;

        private bool _isTotalAmountSet;

        private List<Rectangle> _DrawBoxRec;
        private bool disposedValue;

        public OCRHelperResult()
        {
            // Both reference-type collections start non-null, so callers can append text or add
            // rectangles without a null check.
            AllText = new StringBuilder();
            DocumentName = string.Empty;
            isDocumentNameSet = false;
            // DateTime.MinValue marks that no date was found; isDocumentDateSet separates it from
            // a parsed date.
            DocumentDate = DateTime.MinValue;
            DocumentDateOrign = string.Empty;
            isDocumentDateSet = false;
            InvoiceNo = string.Empty;
            InvoiceNoOrign = string.Empty;
            isInvoiceNoSet = false;
            Tel = string.Empty;
            TelOrign = string.Empty;
            isTelSet = false;
            // Zero can also be a real total, so isTotalAmountSet is the only sign that an amount
            // was found.
            TotalAmount = decimal.Zero;
            TotalAmountOrign = string.Empty;
            isTotalAmountSet = false;
            DrawBoxRec = new List<Rectangle>();
        }

        public StringBuilder AllText { get => _AllText; set => _AllText = value; }
        public string DocumentName { get => _DocumentName; set => _DocumentName = value; }
        public bool isDocumentNameSet { get => _isDocumentNameSet; set => _isDocumentNameSet = value; }
        public DateTime DocumentDate { get => _DocumentDate; set => _DocumentDate = value; }
        public string DocumentDateOrign { get => _DocumentDateOrign; set => _DocumentDateOrign = value; }
        public bool isDocumentDateSet { get => _isDocumentDateSet; set => _isDocumentDateSet = value; }
        public string InvoiceNo { get => _InvoiceNo; set => _InvoiceNo = value; }
        public string InvoiceNoOrign { get => _InvoiceNoOrign; set => _InvoiceNoOrign = value; }
        public bool isInvoiceNoSet { get => _isInvoiceNoSet; set => _isInvoiceNoSet = value; }
        public string Tel { get => _Tel; set => _Tel = value; }
        public string TelOrign { get => _TelOrign; set => _TelOrign = value; }
        public bool isTelSet { get => _isTelSet; set => _isTelSet = value; }
        public decimal TotalAmount { get => _TotalAmount; set => _TotalAmount = value; }
        public string TotalAmountOrign { get => _TotalAmountOrign; set => _TotalAmountOrign = value; }
        public bool isTotalAmountSet { get => _isTotalAmountSet; set => _isTotalAmountSet = value; }
        public List<Rectangle> DrawBoxRec { get => _DrawBoxRec; set => _DrawBoxRec = value; }

        /// <summary>
        /// The cleanup branch is empty, so the only effect is setting disposedValue once.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                }

                disposedValue = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            // No finalizer is declared here, so this call only matters for a subclass that adds
            // one.
            GC.SuppressFinalize(this);
        }
    }
}
