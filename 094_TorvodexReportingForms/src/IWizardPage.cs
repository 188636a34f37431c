/*
 * Contract for one wizard page: page indexes for navigation, button visibility, caption,
 * description, error text, and help. Activate receives data from the previous page. Deactivate
 * returns a bool and passes data onward through its out parameter.
 */
using System;

namespace Torvodex.Reporting.Forms
{
  public interface IWizardPage : IDisposable
  {
    int PreviousPage
    {
      get;
    }

    int NextPage
    {
      get;
    }

    bool ShowHelpButton
    {
      get;
    }

    bool ShowFinishButton
    {
      get;
    }

    string Caption
    {
      get;
    }

    string Description
    {
      get;
    }

    string ErrorText
    {
      get;
    }

    bool ErrorInBox
    {
      get;
    }

    void OnHelp();

    void Activate(bool firstTime, object previousPageData);

    bool Deactivate(bool advancing, out object nextPageData);

    void ForEachAction(object parameter, bool isActive);
  }
}
