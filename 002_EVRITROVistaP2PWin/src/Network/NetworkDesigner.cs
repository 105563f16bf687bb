using System.ComponentModel.Design;
using System.Windows.Forms.Design;

namespace EVRITRO.VistaP2P.Win.Network
{
    public class NetworkDesigner : ControlDesigner
    {
        /// <summary>
        /// A new collection on every get, holding the action list that supplies the smart-tag
        /// entries for the network manager.
        /// </summary>
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                DesignerActionListCollection actionLists = new DesignerActionListCollection();
                actionLists.Add(new NetworkDesignerActionList(Component));
                return actionLists;
            }
        }
    }
}
