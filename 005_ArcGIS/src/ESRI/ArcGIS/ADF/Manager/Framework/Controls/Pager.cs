/*
 * Pages another control's data. When data-bound, it finds the target control by reference or by
 * ID, wraps the incoming data in a PagedDataSource sized by PageSize and set to the page named in
 * the query string, and assigns that to the target's DataSource property through reflection before
 * binding it. The total item and page counts are kept in view state, so later requests can rebuild
 * the previous link, the "start - end of total" label and the next link. The page number travels
 * only in the URL: each link repeats the current query string with the page parameter replaced.
 */
#region

using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Reflection;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

#endregion

namespace ESRI.ArcGIS.ADF.Manager.Framework.Controls
{
	#region Pager class

	/// <summary>
	///		Control that pages the data source of another control and renders previous/next links.
	/// </summary>
	public class Pager : CompositeDataBoundControl
	{
		#region Fields

		private PagerSettings _pagerSettings;
		private string _queryStringPageIndexParameter;
		private int _pageSize;
		private string _controlIdToPage;
        private Control _controlToPage;

		#endregion

		#region Properties

		[PersistenceMode( PersistenceMode.InnerProperty )]
		[Description("Pager Settings")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public PagerSettings PagerSettings
		{
			get
			{
				// Created on first access. If view state is already being tracked, tracking starts
				// on the new settings too, so later changes to them are persisted.
				if (_pagerSettings == null)
				{
					_pagerSettings = new PagerSettings();
					if (base.IsTrackingViewState)
					{
						((IStateManager)_pagerSettings).TrackViewState();
					}
				}

				return _pagerSettings;
			}
		}

		[Description("The query string parameter for the page number.")]
		[DefaultValue("Page")]
		public string QueryStringPageIndexParameter
		{
			get
			{
				// Both null and empty fall back to "Page", so the getter never returns an empty
				// name.
				if( string.IsNullOrEmpty( _queryStringPageIndexParameter ) )
					_queryStringPageIndexParameter = "Page";
				return _queryStringPageIndexParameter;
			}
			set { _queryStringPageIndexParameter = value; }
		}

		[Description("Number of records to display.")]
		[DefaultValue("25")]
		public int PageSize
		{
			get
			{
				// Zero stands for "not set" and becomes 25; a negative value is returned
				// unchanged.
				if( _pageSize == 0 )
					_pageSize = 25;
				return _pageSize;
			}
			set { _pageSize = value; }
		}

		[Description("Id of the control to page.")]
		public string ControlIdToPage
		{
			get { return _controlIdToPage; }
			set { _controlIdToPage = value; }
		}

		[Browsable(false)]
		public Control ControlToPage
        {
            get { return _controlToPage; }
			set { _controlToPage = value; }
        }

		public int CurrentPageIndex
		{
			get
			{
				// The URL carries a 1-based page number and this property is 0-based: "?Page=3"
				// gives index 2. Without the parameter, the first page is assumed.
				string pageIndex = HttpContext.Current.Request.QueryString[ QueryStringPageIndexParameter ];
				if( string.IsNullOrEmpty( pageIndex ) )
					return 0;
				else
					return Int32.Parse( pageIndex ) - 1;
			}
		}

		public int Count
		{
			get
			{
				// Count and PageCount are written only while data-binding, so both read 0 before
				// the first bind.
				if( ViewState[ "Count" ] == null )
					return 0;
				else
					return (int) ViewState[ "Count" ];
			}
		}

		public int PageCount
		{
			get
			{
				if( ViewState[ "PageCount" ] == null )
					return 0;
				else
					return (int) ViewState[ "PageCount" ];
			}
		}

		public int StartIndex
		{
			// 1-based position of the first item shown: with page index 2 and PageSize 25 this is
			// 51.
			get { return CurrentPageIndex * PageSize + 1; }
		}

		public int EndIndex
		{
			get
			{
				// Clamped to Count on the last page: with page index 2, PageSize 25 and Count 60,
				// the value is 60 rather than 75.
				if( ( CurrentPageIndex + 1 ) * PageSize > Count )
					return Count;
				else
					return ( CurrentPageIndex + 1 ) * PageSize;
			}
		}

		#endregion
        
		#region Methods

		protected override void CreateChildControls()
		{
			// Clearing first stops a rebuild during data-binding from adding a second set of
			// links.
			Controls.Clear();
			createNextPrevControls();
		}

        protected override int CreateChildControls( IEnumerable dataSource, bool dataBinding )
        {

            // Without a non-null source during binding, nothing is paged and 0 is returned.
            if (dataBinding && dataSource != null)
            {
                //Initialize the ControlToPage property if not already set.
                if (_controlToPage == null)
                {
                    //Attempt to find the control and set the property.
                    if (!string.IsNullOrEmpty(_controlIdToPage))
                    {
                        // Page.FindControl looks only in the page's own naming container, so the
                        // ID must be reachable from there.
                        _controlToPage = this.Page.FindControl(_controlIdToPage);
                    }
                }

                if (_controlToPage == null)
                    throw new Exception(string.Format("Cannot find control {0}.", _controlIdToPage));
                
                var pds = new PagedDataSource();
                pds.DataSource = dataSource;
                pds.AllowPaging = true;
                pds.PageSize = PageSize;
                pds.CurrentPageIndex = CurrentPageIndex;

                // Stored before the target binds, so the label and links built below can read
                // them.
                ViewState[ "Count" ] = pds.DataSourceCount;
                ViewState[ "PageCount" ] = pds.PageCount;

                //Set the control's data source.
                PropertyInfo pi = (_controlToPage).GetType().GetProperty("DataSource");
                if (pi == null)
                    throw new Exception(string.Format("Control {0} cannot bind to a data source.", _controlIdToPage));
                pi.SetValue(_controlToPage, pds, null);

                (_controlToPage).DataBind();
                
                // Rebuilt after the counts are set, because any earlier build used stale or zero
                // counts.
                CreateChildControls();
                
                // This is the number of items on the current page, not the total.
                return pds.Count;
            }
            return 0;
        }

		protected override void Render( HtmlTextWriter writer )
		{
            // Overrides the default rendering so the children are wrapped in a span that carries
            // the control's own attributes.
            AddAttributesToRender( writer );
            writer.RenderBeginTag( HtmlTextWriterTag.Span );
            RenderChildren( writer );
            writer.RenderEndTag();
		}

		private void createNextPrevControls()
		{
			// Prev
			var prev = new HyperLink();
			prev.ID = "PrevLink";
			prev.Text = HttpUtility.HtmlEncode( PagerSettings.PreviousPageText );
			prev.ImageUrl = PagerSettings.PreviousPageImageUrl;
			// The first page gets a disabled link with no target, styled so the cursor does not
			// suggest it can be clicked.
			if( CurrentPageIndex == 0 ) // First page.
			{
				prev.Enabled = false;
				prev.Attributes["style"] = "cursor:default";
            }
            else
            {
                prev.NavigateUrl = getUrlForPage( CurrentPageIndex - 1 );
            }
            Controls.Add( prev );

			var lbl = new Label();
			lbl.ID = "Label";
			if( Count == 0 )
			{
				lbl.Text = "0 - 0 of 0";
				// With nothing to page, the whole pager is hidden rather than showing an empty
				// range.
				Visible = false;
			}
			else
			{
				lbl.Text = string.Format( "{0} - {1} of {2}", StartIndex, EndIndex, Count );
				Visible = true;
			}
			Controls.Add( lbl );
            
			// Next
			var next = new HyperLink();
			next.ID = "NextLink";
			next.Text = HttpUtility.HtmlEncode( PagerSettings.NextPageText );
			next.ImageUrl = PagerSettings.NextPageImageUrl;
			// The last page has index PageCount - 1; on it, the next link is disabled the same way
			// as the previous link.
			if( CurrentPageIndex == ( PageCount - 1 ) ) // Last page.
			{
				next.Enabled = false;
				next.Attributes["style"] = "cursor:default";
            }
            else
            {
                next.NavigateUrl = getUrlForPage( CurrentPageIndex + 1 );
            }
            Controls.Add( next );
        }

        public string getUrlForPage( int pageIndex )
        {
            var sb = new StringBuilder();
            NameValueCollection query = HttpContext.Current.Request.QueryString;
			for( int i = 0; i < query.Count; i++ )
			{
				// Values without a key are dropped from the rebuilt query.
				if( query.Keys[ i ] != null )
				{
					// The existing page parameter is skipped so that only the new one appended
					// below appears.
					if( !query.Keys[ i ].Equals( QueryStringPageIndexParameter ) )
					{
						if( sb.ToString().Length > 0 )
						    sb.Append( '&' );
						sb.Append( string.Format( "{0}={1}", Page.Server.UrlEncode( query.Keys[ i ] ), Page.Server.UrlEncode( query[ i ] ) ) );
					}
				}
			}
			if( sb.ToString().Length > 0 )
			    sb.Append( '&' );
			// Converts back to the 1-based URL form: with "?q=x&Page=2" and pageIndex 2, the
			// result is "<app-relative path>?q=x&Page=3".
			sb.Append( string.Format( "{0}={1}", QueryStringPageIndexParameter, pageIndex + 1 ) );

            return Page.AppRelativeVirtualPath + "?" + sb.ToString();
		}

		#endregion
	}

	#endregion
}
