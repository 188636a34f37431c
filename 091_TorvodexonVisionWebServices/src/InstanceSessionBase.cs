using System;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;

public abstract class InstanceSessionBase : Page
{
    private string sequenceID;

    public string SequenceID { get { return sequenceID; } }

    // Create a new sequenceID
    private string NewSequenceID()
    { return Guid.NewGuid().ToString(); }

    // Get the form data linked with a sequenceID
    private object GetFormData(string sid)
    {
        var dict = (Dictionary<string, object>)Session["FormDataObjects"];

        if (dict.ContainsKey(sid))
            return dict[sid];

        return null;
    }

    // Get the form data linked with the current sequenceID
    protected object GetFormData()
    {
        var fd = GetFormData(sequenceID);
        if (fd == null)
            throw new Exception("Form data was not found in the session.  This could have been caused by opening a duplicate window using \"Ctrl-N\".  Close this window and the duplicate window should be OK.");

        return fd;
    }


    // Link form data with a sequenceID
    private void LinkFormData(string sid, object formData)
    {
        var dict = (Dictionary<string, object>)Session["FormDataObjects"];

        foreach (object instance in dict.Values)
        {
            if (formData.Equals(instance))
                throw new Exception("Tried to load multiple instances of the same form data.");
        }

        dict[sid] = formData;
    }

    // Remove the form data linked with a sequenceID
    private void UnlinkFormData(string sid)
    {
        var dict = (Dictionary<string, object>)Session["FormDataObjects"];

        if (dict.ContainsKey(sid))
            dict.Remove(sid);
    }

    // Create an instance of the object to load
    protected abstract object NewFormData();

    protected override void OnInit(EventArgs e)
    {
        // Create a HiddenField element to store the sequenceID
        var hdSequenceID = new HiddenField();
        hdSequenceID.ID = "hdSequenceID";
        hdSequenceID.Value = "";

        Form.Controls.Add(hdSequenceID);

        // If no form data has been loaded, setup a new dictionary
        if (Session["FormDataObjects"] == null)
            Session["FormDataObjects"] = new Dictionary<string, object>();

        // Call the base class
        base.OnInit(e);
    }

    protected sealed override void OnLoad(EventArgs e)
    {
        // Get the sequenceID from the HiddenField             
        sequenceID = ((HiddenField)Form.FindControl("hdSequenceID")).Value;

        // If this is postback, use this sequenceID
        if (!Page.IsPostBack)
        {
            // Check if a sequenceID was passed on the querystring
            object objFormData = null;

            if (Page.Request.Params["SequenceID"] != null)
            {
                // This sequenceID is linked with previous form data
                string sid = Page.Request.Params["SequenceID"];

                // Unlink the form data from the previous sequenceID
                objFormData = GetFormData(sid);
                UnlinkFormData(sid);
            }
            else
            {
                // Normally we need new form data
                objFormData = NewFormData();
            }

            // Generate a new sequenceID and link a existing or a new instance with it
            sequenceID = NewSequenceID();
            LinkFormData(sequenceID, objFormData);
        }

        base.OnLoad(e);
    }

    protected sealed override void OnPreRender(EventArgs e)
    {
        // Create a new sequenceID for every page and link the instance with it                   
        Object obj = GetFormData(sequenceID);
        UnlinkFormData(sequenceID);

        sequenceID = NewSequenceID();
        LinkFormData(sequenceID, obj);

        ((HiddenField)FindControl("hdSequenceID")).Value = sequenceID;

        base.OnPreRender(e);
    }
}
