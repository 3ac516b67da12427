<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="license.aspx.vb" Inherits="licensing_calranex_license" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta charset="utf-8"/>
    <meta http-equiv="X-UA-Compatible" content="IE=11">
    <meta name="viewport" content="width=device-width, initial-scale=1">

    <link rel="stylesheet" href="assets/bootstrap-3.4.1.css" crossorigin="anonymous">
    <script src="../../js/jquery.js"></script>
    <script src="assets/bootstrap-3.4.1.js"></script>
    <script src="../../js/jquery.ak_countdown_1_2.js"></script>

    <title></title>

    <!--
    <style>
        .bg-light { background:#f8f9fa; }
        .logo-container { height:80px; background:url(assets/logo.png) no-repeat 50% 50%; background-size:100%; margin:16px 92px 0px 92px; }
        .TfrmLicenseSplash_wizard_box { background:dimgray; color:white; text-align:center; margin:10px 0; padding:20px; min-height:64px; }
    </style>
        -->

    <link rel="stylesheet" href="https://stackpath.bootstrapcdn.com/twitter-bootstrap/2.3.2/css/bootstrap-combined.min.css" integrity="sha384-4FeI0trTH/PCsLWrGCD1mScoFu9Jf2NdknFdFoJhXZFwsvzZ3Bo5sAh7+zL8Xgnd" crossorigin="anonymous">

    <style type="text/css">
      .bg-light { background: #f8f9fa; }
      .box { width: 400px; background: #fff; border: 1px solid #E2E2E2; margin-top: 50px; padding: 20px; }
      .box--input-width { width: 350px; }
      .logo-container { text-align: center; margin: 40px 0 0 0; }
      .text-bold { font-weight: bold; }
      .m-0 { margin: 0; }
      .m-2 { margin: 20px; }
      .mb-1 { margin-bottom: 10px }
      .mb-2 { margin-bottom: 20px }
      .mt-1 { margin-top: 10px }
      .mt-2 { margin-top: 20px }
    </style>

</head>
<body class="bg-light">
    <form id="form1" runat="server">
        <!--
        <div class="container box">

            <div>
                <button type="button" class="btn btn-primary">NTM</button>
            </div>

            <div class="logo-container"></div>

            <hr />
            
            <div class="TfrmLicenseSplash_wizard_box align-middle">
                Ich besitze einen Lizenzschlüssel und möchte die Anwendung freischalten
            </div>

            <div class="TfrmLicenseSplash_wizard_box">
                Ich möchte die Anwendung 30 Tage als Vollversion testen
            </div>

            <div class="control-group mt-2 ">
                <label class="control-label text-bold" for="wizard_login">SIP-Benutzername</label>
                <input class="input-xlarge box--input-width m-0" autofocus="autofocus" autocomplete="off" autocorrect="off" autocapitalize="none" type="text" name="wizard[login]" id="wizard_login" />
                <small class="help-block mb-1">z.B. 777012345678 (ohne SIP-Server)</small>
            </div>

        </div>
        -->
        
    </form>
</body>
</html>
