/*
 * Gives ChatControl Windows Forms design-time support by supplying a single action list built over
 * the component being designed.
 */
using System.Windows.Forms.Design;
using System.ComponentModel.Design;



namespace EVRITRO.VistaP2P.Win.Chat
{
    public class ChatDesigner : ControlDesigner
    {
        private ChatControl ChatControl
        {
            get { return (ChatControl)Component; }
        }

        public override DesignerActionListCollection ActionLists
        {
            get
            {
                DesignerActionListCollection actionLists = new DesignerActionListCollection();
                // A new collection is built on every read of this property, and the designed
                // component is handed to the action list.
                actionLists.Add(new ChatDesignerActionList(Component));
                return actionLists;
            }
        }




    }
}
