using System;
using System.Text;


namespace Dorveren.ElmeRio.Core.Impl.Common
{
    /// <summary>
    /// Enumeration for which type of navigation is supported for an Application.
    /// </summary>
    public enum NavigationMethod
    {
        /// <summary>
        /// This method will open the URL within a uniquely named IFrame depending upon the supported application.
        /// </summary>
        UniqueIFrame,
        /// <summary>
        /// This method will open the URL within the <c>default</c> IFrame.
        /// </summary>
        DefaultIFrame
    }

    /// <summary>
    /// Enumeration for which type of handling method the Drillback will require.
    /// </summary>
    public enum DrillbackMethod
    {
        /// <summary>
        /// This method will redirect the URL specified in an external browser.
        /// </summary>
        URLRedirect,
        /// <summary>
        /// This method will send the raw drillback other javascript specified to the page and have the client call it.
        /// </summary>
        JavascriptMessage,
        /// <summary>
        /// This method will open the URL specified in the drillback (internal necessarily).
        /// </summary>
        URLRedirect_External,
    }

    /// <summary>
    /// Enumeration for  which method favorites will be sent to the ElmeRio server/application.
    /// </summary>
    public enum FavoritesMethod
    {
        /// <summary>
        /// This method will redirect to the URL specified by redirecting to a particular URL.
        /// </summary>
        URLRedirect,
        /// <summary>
        /// This method will not send a URL/redirect, but will call a javascript argument specified.
        /// </summary>
        JavascriptMessage,
    }
    /// <summary>
    /// Object for mapping an ADF application's data within ElmeRio.
    /// </summary>
    public class ApplicationInfo
    {
        /// <summary>
        /// isSharepointApp is not set by the parameterized constructor, so it stays false until the
        /// IsSharepointApp setter is called.
        /// </summary>
        private String logicalId;
        private NavigationMethod navMethod;
        private DrillbackMethod drillbackMethod;
        private FavoritesMethod favMethod;
        private Boolean isSharepointApp;
        private String targetUrl;
        private string appContext;

        /// <summary>
        /// Default <c>ApplicationInfo</c> object constructor.
        /// </summary>
        public ApplicationInfo()
        {
        }


        /// <summary>
        /// Constructor for an <c>ApplicationInfo</c> object.
        /// </summary>
        /// <param name="logicalId">The logical identifier for the application which the drillback, favorites, or UI mode should be mapped to.</param>
        /// <param name="dm">The mechanism, defined in <see cref="DrillbackMethod">DrillbackModel</see>, for which the drillback requests should be handled.</param>
        /// <param name="fm">The mechanism, defined in <see cref="FavoritesMethod">FavoritesModel</see>, for which the favorites requests should be handled.</param>
        /// <param name="nm">The mechanism, defined in <see cref="NavigationMethod">NavigationModel</see>, for which the user interface integration should handle navigation requests.</param>
        /// <param name="targetUrl">The targetURL for the GET-style parameters of the page.  This is only required for Sharepoint-based interfaces.</param>
        /// <param name="appContext">The internal ElmeRio identifier for the contexutal filtering of favorites requests from in the Eclipse UI.</param>
        public ApplicationInfo(String logicalId, DrillbackMethod dm, FavoritesMethod fm,
                               NavigationMethod nm, String targetUrl, string appContext)
        {
            // Every argument is stored as given with no null or empty check; targetUrl and
            // appContext may legitimately be null when the application does not need them.
            this.logicalId = logicalId;
            this.drillbackMethod = dm;
            this.favMethod = fm;
            this.navMethod = nm;
            this.targetUrl = targetUrl;
            this.appContext = appContext;
        }


        /// <summary>
        /// Accessor for the logical id value of this application.
        /// </summary>
        public String LogicalId
        {
            get { return logicalId; }
            set { logicalId = value; }
        }

        /// <summary>
        /// Accessor to get is this is a Sharepoint application.
        /// </summary>
        public Boolean IsSharepointApp
        {
            get { return isSharepointApp; }
            set { isSharepointApp = value; }
        }

        /// <summary>
        /// Accessor for the targetUrl value of this application.
        /// </summary>
        public String TargetUrl
        {
            get { return targetUrl; }
            set { targetUrl = value; }
        }

        /// <summary>
        /// Accessor for the navigation method which will handle all navigation requests.
        /// </summary>
        public NavigationMethod NavigationMethod
        {
            get
            {
                return this.navMethod;
            }
            set
            {
                this.navMethod = value;
            }
        }

        /// <summary>
        /// Accessor for the favorites method handling of all favorites requests.
        /// </summary>
        public FavoritesMethod FavoritesMethod
        {
            get
            {
                return this.favMethod;
            }
            set
            {
                this.favMethod = value;
            }
        }

        /// <summary>
        /// Accessor for the drillback method handling of all drillback requests.
        /// </summary>
        public DrillbackMethod DrillbackMethod
        {
            get
            {
                return this.drillbackMethod;
            }
            set
            {
                this.drillbackMethod = value;
            }
        }

        /// <summary>
        /// Accessor for the internal context identifier used to filter favorites requests; it may
        /// be null when the object was made with the default constructor.
        /// </summary>
        public string AppContext
        {
            get
            {
                return this.appContext;
            }
            set
            {
                this.appContext = value;
            }
        }



        /// <summary>
        /// A string representative form of the contents of the application object.
        /// </summary>
        /// <returns>A string representing all hardcoded values to expect for this application.</returns>
        public override String ToString()
        {
            // Each value is placed on its own line after "Name = ", and null strings are appended
            // as nothing, so a missing TargetUrl prints as "TargetUrl = " with an empty value.
            StringBuilder builder = new StringBuilder();
            builder.Append("LogicalId = ");
            builder.Append(this.LogicalId);
            builder.Append("\nNavMethod = ");
            // Enum values are appended by name, for example "NavMethod = UniqueIFrame".
            builder.Append(this.NavigationMethod);
            builder.Append("\nDrillbackMethod = ");
            builder.Append(this.DrillbackMethod);
            builder.Append("\nFavoritesMethod = ");
            builder.Append(this.FavoritesMethod);
            builder.Append("\nisSharepointApp = ");
            builder.Append(this.IsSharepointApp);
            builder.Append("\nTargetUrl = ");
            builder.Append(this.TargetUrl);
            builder.Append("\nAppContext = ");
            builder.Append(this.AppContext);
            return builder.ToString();
        }
    }
}
