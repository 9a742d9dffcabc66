using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    //
    // SearchHighlightTextInUIElement is class used to search & highlight the specified text within a UI Element
    //
    public class SearchHighlightTextInUIElement
    {
        //UIElement that shall be searched and highted within it
        private UIElement m_uiSearchedElement;

        //List of rectangles that represent highlighted areas
        private ICollection<HighlightRectangle> m_rectangles = new System.Collections.ObjectModel.ObservableCollection<HighlightRectangle>();

        // Store recent text search
        private string m_sTextSearch = "";        

        /// <summary>
        /// A null element is allowed, and searches then produce no rectangles.
        /// </summary>
        public SearchHighlightTextInUIElement(UIElement uiSearchedElement)
        {
            this.m_uiSearchedElement = uiSearchedElement;
        }

        /// <summary>
        /// The collection is observable so bound views redraw. It is cleared and refilled on each
        /// search.
        /// </summary>
        public ICollection<HighlightRectangle> HighlightRectangles
        {
            get { return m_rectangles; }
        }

        public string TextSearch 
        { 
            get { return m_sTextSearch;}
            set { m_sTextSearch = value; }
        }

        public UIElement UISearchedElement
        {
            get { return m_uiSearchedElement; }
        }

        // Search for a particular text and highlight all matching instances
        public void SearchAndHighlight(string sSearchText)
        {
            //Clear the previous highlighted rectangles
            HighlightRectangles.Clear();

            //No need search for empty text
            if (null == m_uiSearchedElement || null == sSearchText || 0 == sSearchText.Length)
                return;
            
            // Store the term before searching, because ApplyHighlighting reads TextSearch rather
            // than the argument.
            m_sTextSearch = sSearchText;

            //Search for the text and highlight
            if (null == m_uiSearchedElement)
                return;

            DoSearch(sSearchText, m_uiSearchedElement);
        }

        //Recursively search for the text amongst descendents
        void DoSearch(string sSearchText, DependencyObject searchIn)
        {
            // Cast to parentHost to search for any hosted content
            IContentHost contentHost = searchIn as IContentHost;
            if (null != contentHost)
            {
                // Resolves to the private overload. A host that is not a UIElement becomes null
                // there and is skipped.
                DoSearch(contentHost as UIElement, contentHost);
            }
            else
            {
                DocumentViewerBase docContentHost = searchIn as DocumentViewerBase;
                if (null != docContentHost)
                {
                    foreach (DocumentPageView page in docContentHost.PageViews)
                    {
                        contentHost = page.DocumentPage as IContentHost;
                        if (null != contentHost)
                        {
                            // Rectangles from document pages are measured relative to the page
                            // view that displays them.
                            DoSearch(page, contentHost);
                        }
                    }
                }
            }

            //Recursively search for text
            int nChildrenCount = VisualTreeHelper.GetChildrenCount(searchIn);
            // Children are still walked after a host has been searched, so hosts nested inside it
            // are searched too.
            for (int i = 0; i < nChildrenCount; i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(searchIn, i);
                DoSearch (sSearchText, child);               
            }
        }

        /// <summary>
        /// Search for text within an IContentHost  and highlight it
        /// </summary>
        private void DoSearch(UIElement uiHost, IContentHost contentHost)
        {
            if (null == uiHost)
                return;

            //find the child document container of a IContentHost
            TextBlock textBlock = contentHost as TextBlock;
            TextPointer textPointer = textBlock != null ? textBlock.ContentStart : null;

            //I realized that TextPointer walk will not navigat inde TextBlocks so iterate all visuals for run
            IEnumerator<IInputElement> hostedElements = contentHost.HostedElements;
            while (hostedElements.MoveNext())
            {
                var run = hostedElements.Current as Run;
                if (null != run && !string.IsNullOrEmpty(run.Text))
                {
                    // The callback turns a character offset and length within this run into a box
                    // in the coordinates of the searched element.
                    ApplyHighlighting(run.Text, (start, length) =>
                                                    {
                                                        TextPointer textPointer1 = run.ContentStart;

                                                        //get the rectangle area of the range in the text
                                                        textPointer1 = textPointer1.GetPositionAtOffset(start, LogicalDirection.Forward);
                                                        Rect startRect = textPointer1.GetCharacterRect(LogicalDirection.Forward);
                                                        textPointer1 = textPointer1.GetPositionAtOffset(length, LogicalDirection.Forward);
                                                        Rect endRect = textPointer1.GetCharacterRect(LogicalDirection.Backward);

                                                        //get the rectangle area occupied by that text (notice that the text can span beyond 1 line so we have to concatante both rect)
                                                        Rect targetRect = new Rect(startRect.TopLeft, endRect.BottomRight);

                                                        //Translate the text rectangle from the hostHost to display area
                                                        Point ptTranlated = uiHost.TranslatePoint(new Point(0, 0), m_uiSearchedElement);
                                                        // If the host sits at (10,20) inside the searched
                                                        // element, a box at (5,0) moves to (15,20).
                                                        targetRect.Offset(ptTranlated.X, ptTranlated.Y);
                                                        return targetRect;
                                                    });
                }
            }
        }

        // Search for highlights inside a single block of text
        void ApplyHighlighting(string text, Func<int, int, Rect> getRectHandler)
        {
            // Loop through all instances
            int nSearchFromIndex = 0;
            // Matches are taken left to right and the scan resumes after the end of each one, so
            // they never overlap. Searching "aaaa" for "aa" gives hits at 0 and 2. Comparison
            // ignores case under the current culture. TextSearch must be non-empty, or the start
            // index would never advance.
            while (true)
            {
                // Search for next instance of the requested word
                int nCharIndex = text.IndexOf(TextSearch, nSearchFromIndex, StringComparison.CurrentCultureIgnoreCase);
                if (-1 == nCharIndex)
                    break;

                Rect targetRect = getRectHandler(nCharIndex, TextSearch.Length);
                // Empty rectangles are not recorded, so the collection only holds drawable boxes.
                if (Rect.Empty != targetRect)
                    HighlightRectangles.Add(new HighlightRectangle(targetRect.Top, targetRect.Left, targetRect.Width, targetRect.Height));

                // Move past this instance
                nSearchFromIndex = nCharIndex + TextSearch.Length;
            }
        }
    }
    /// <summary>
    /// Immutable screen box, in the searched element's coordinates, for one match.
    /// </summary>
    public class HighlightRectangle
    {
        private readonly double m_top;
        private readonly double m_left;
        private readonly double m_width;
        private readonly double m_height;

        public HighlightRectangle(double top, double left, double width, double height)
        {
            m_top = top;
            m_left = left;
            m_width = width;
            m_height = height;
        }

        public double Top
        {
            get { return m_top; }
        }

        public double Left
        {
            get { return m_left; }
        }

        public double Width
        {
            get { return m_width; }
        }

        public double Height
        {
            get { return m_height; }
        }
    }
}
