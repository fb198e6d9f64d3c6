/*
 * Exposes two billing menu items of the main menu as properties. Each setter detaches the Click
 * handler from the item it replaces and attaches it to the new one, so only the assigned item
 * raises that handler.
 */
#region #using Directives

using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

using GallaTor.Winforms.Krypton.Forms;

#endregion

namespace Lordaren.Progs.GestIpg.ClientWinforms;

public sealed partial class MenuPrincipal : BaseForm
{

    #region #Menus|FACTURATION

    internal ToolStripMenuItem Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins
    {
        // An instance accessor marked Synchronized locks the form instance, so the getter and
        // setter of this property cannot run at the same time on one form.
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            // Detaching before the swap stops the replaced item from still calling the handler,
            // and reassigning the same item ends with one subscription rather than two.
            if (_Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins != null)
            {
                _Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins.Click -= new EventHandler(Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins_Click);
            }
            _Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins = value;
            // Assigning null leaves the property with no item and no handler wired.
            if (_Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins != null)
            {
                _Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins.Click += new EventHandler(Mnu_Fact_Cotisation_Init_VerifCotisation_MouvementsBovins_Click);
            }
        }
    }

    /// <summary>
    /// This property reads and writes the _Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel field and
    /// wires Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel_Click, whatever the property name says.
    /// </summary>
    internal ToolStripMenuItem Mnu_Fact_GestMat_SaisieBC_Bovins_Materiel_Manuel
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel != null)
            {
                _Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel.Click -= new EventHandler(Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel_Click);
            }
            _Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel = value;
            if (_Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel != null)
            {
                _Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel.Click += new EventHandler(Mnu_Fact_GestMat_SaisieBC_Bovins_Tout_Manuel_Click);
            }
        }
    }

    #endregion

}
